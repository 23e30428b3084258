/*
 * Carries one sender name entry as built by Senders from the server's list, turning the raw text
 * fields into typed properties: a numeric-name flag, a default flag, and a SenderStatus with an
 * Arabic label in State.
 */
using System;

namespace SMSManager
{
    /// <summary>
    /// فئة النصوص المستخدمة كمرسل
    /// </summary>
    public class Sender
    {
        public Sender()
        {
        }
        public Sender(int id, string sendername, string state, string activestate, string isdefault)
        {
            ID = id;
            SenderName = sendername;
            ActiveState = activestate;
            Int64 output;
            // IsNumber is true only when the whole name parses as a 64-bit integer, e.g. '12345'
            // but not 'ABC'; it stays false for a null or empty name.
            if (!String.IsNullOrEmpty(sendername))
                IsNumber = Int64.TryParse(sendername, out output);
            // Only the exact text '1' marks the default sender; anything else, including null, is
            // false.
            if (isdefault == "1")
                ISDefult = true;
            else
                ISDefult = false;
            // Matching ignores case; any other value leaves Status at its default, Activated, and
            // State keeps the raw text. A null state throws here.
            switch (state.ToLower())
            {
                case "yes":
                    Status = SMSManager.Senders.SenderStatus.Activated;
                    state = "مفعل";
                    break;
                case "no":
                    Status = SMSManager.Senders.SenderStatus.DeActivated;
                    state = "غير مفعل";
                    break;
                case "new":
                    Status = SMSManager.Senders.SenderStatus.New;
                    state = "جديد";
                    break;
            }
            State = state;
        }
        public int ID { get; set; }
        public string SenderName { get; set; }
        public string State { get; set; }
        public string ActiveState { get; set; }
        public Boolean ISDefult { get; set;}
        public Boolean IsNumber { get; set; }
        public Senders.SenderStatus Status { get; set; }
    }
}
