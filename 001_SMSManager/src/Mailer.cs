/*
 * Sends one HTML e-mail through Gmail's SMTP server, logging in with the From address and
 * Password. All five properties should be set before SendGMail, which reports success as a bool
 * instead of throwing.
 */
using System;
using System.Net.Mail;
using System.Net.Mime;
using System.Net;

namespace SMSManager
{
    public class Mailer
    {
        public string From { get; set; }
        public string To { get; set; }
        public string Password { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }

        public bool SendGMail()
        {
            bool Sent = false;
            try
            {
                using (MailMessage mail = new MailMessage())
                using (SmtpClient SmtpServer = new SmtpClient("smtp.gmail.com"))
                {
                    mail.From = new MailAddress(From);
                    // MailAddressCollection.Add accepts a comma-separated list, so To may name
                    // several recipients.
                    mail.To.Add(To);
                    mail.Subject = Subject;
                    mail.Body = Body;

                    // Port 587 with EnableSsl set upgrades the connection with STARTTLS.
                    SmtpServer.Port = 587;
                    SmtpServer.Credentials = new System.Net.NetworkCredential(From, Password);
                    SmtpServer.EnableSsl = true;
                
                    mail.IsBodyHtml = true;

                    SmtpServer.Send(mail);
                }
                // Reached only when Send returned without throwing; an invalid address, failed
                // login or network error gives false.
                Sent = true;
            }
            catch (Exception ex)
            {
                Sent = false;
            }
            return Sent;
        }
    }
}
