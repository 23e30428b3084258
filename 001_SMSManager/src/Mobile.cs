/*
 * Cleans free-form lists of mobile numbers. FilterNumbers turns many separator characters into
 * commas, splits the text, optionally drops repeated pieces, and keeps only the pieces
 * IsTrueNumber accepts, writing the result back through the ref parameter as a comma-separated
 * list. IsTrueNumber keeps only digits, drops leading zeros, rewrites some 966-prefixed forms,
 * then accepts lengths of 9 to 15 digits, with numbers starting 9665 required to be exactly 12.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace SMSManager
{
    public class Mobile
    {
        /// <summary>
        /// دالة فلترة الأرقام ذات المظهر الصحيح
        /// </summary>
        /// <param name="_Numbers"> قائمة الأرقام المفصولة بفاصلة "," أو مسافة أو غيرها ويتم فلترتها بعد فصلها </param>
        /// <param name="RemoveReapeatedNumbers"> حذف الأرقام المتكررة </param>
        /// <remarks>بعد الفلترة النتائج سوف تكون بينها فاصلة كما العادة</remarks>
        public static void FilterNumbers(ref string _Numbers, bool RemoveReapeatedNumbers = false)
        {
            // Each listed character, including space, hyphen, dot and newline, becomes a comma;
            // '\r' is left here and removed later by IsTrueNumber.
            if (_Numbers.Contains(";"))
                _Numbers = _Numbers.Replace(";", ",");
            if (_Numbers.Contains("-"))
                _Numbers = _Numbers.Replace("-", ",");
            if (_Numbers.Contains("_"))
                _Numbers = _Numbers.Replace("_", ",");
            if (_Numbers.Contains(":"))
                _Numbers = _Numbers.Replace(":", ",");
            if (_Numbers.Contains("*"))
                _Numbers = _Numbers.Replace("*", ",");
            if (_Numbers.Contains("/"))
                _Numbers = _Numbers.Replace("/", ",");
            if (_Numbers.Contains("\\"))
                _Numbers = _Numbers.Replace("\\", ",");
            if (_Numbers.Contains("."))
                _Numbers = _Numbers.Replace(".", ",");
            if (_Numbers.Contains("'"))
                _Numbers = _Numbers.Replace("'", ",");
            if (_Numbers.Contains("&"))
                _Numbers = _Numbers.Replace("&", ",");
            if (_Numbers.Contains("?"))
                _Numbers = _Numbers.Replace("?", ",");
            if (_Numbers.Contains("|"))
                _Numbers = _Numbers.Replace("|", ",");
            if (_Numbers.Contains(" "))
                _Numbers = _Numbers.Replace(" ", ",");
            if (_Numbers.Contains("\n"))
                _Numbers = _Numbers.Replace("\n", ",");


            // Consecutive separators produce empty pieces, which fail IsTrueNumber's length check
            // and are dropped.
            string[] n = _Numbers.Split(',');
            string[] sNumbers;
            // Distinct compares the raw pieces before normalisation, so '0550123456' and
            // '966550123456' are both kept although both become 966550123456.
            if (RemoveReapeatedNumbers == true)
                sNumbers = n.Distinct().ToArray();
            else
                sNumbers = n;
            string sendNum = "";
            foreach (string number in sNumbers)
            {
                // A copy goes by ref so the normalised form, not the raw piece, is appended.
                string u_number = number;
                if (IsTrueNumber(ref u_number))
                {
                    if (sendNum == "")
                        sendNum = u_number;
                    else
                        sendNum = sendNum + "," + u_number;
                }
            }
            // If no piece passes, the caller's string becomes empty.
            _Numbers = sendNum;
        }
        
        /// <summary>
        /// دالة إختبار مظهر الرقم إذا كان صحيح
        /// </summary>
        /// <param name="strNumber">رقم الجوال</param>
        /// <returns>هل الرقم فيه من البرامج التي تضعها الهواتف</returns>
        public static bool IsTrueNumber(ref string strNumber)
        {
            // The ref argument is overwritten with the cleaned text even when the method returns
            // false.
            strNumber = strNumber.Replace("-", "");
            strNumber = strNumber.Replace("/", "");
            strNumber = strNumber.Replace("\\", "");
            strNumber = strNumber.Replace("*", "");
            strNumber = strNumber.Replace("#", "");
            strNumber = strNumber.Replace("$", "");
            strNumber = strNumber.Replace("%", "");
            strNumber = strNumber.Replace("(", "");
            strNumber = strNumber.Replace(")", "");
            strNumber = strNumber.Replace("[", "");
            strNumber = strNumber.Replace("]", "");
            strNumber = strNumber.Replace("'", "");
            strNumber = strNumber.Replace("+", "");
            strNumber = strNumber.Replace("E", "");
            strNumber = strNumber.Trim();
            // After these two regexes only digits remain; in .NET \d matches any Unicode decimal
            // digit, so non-ASCII digits also survive.
            strNumber = Regex.Replace(strNumber, @"[^\w\,]", "");
            strNumber = Regex.Replace(strNumber, @"\D+", "");
            // This minimum is checked before leading zeros are removed, so the under-9 check
            // further down is still needed.
            if (strNumber.Length <= 8)
                return false;
            while (true)
            {
                // Removes every leading zero: '00966550123456' becomes '966550123456'.
                if (strNumber.StartsWith("0"))
                {
                    strNumber = strNumber.Remove(0, 1);
                }
                else if (strNumber.StartsWith("+"))
                {
                    strNumber = strNumber.Remove(0, 1);
                }
                else
                    break;
            }
            // A zero straight after 966 is removed: '9660550123456' becomes '966550123456'.
            if (strNumber.StartsWith("9660"))
            {
                strNumber = strNumber.Remove(3, 1);
            }
            // A leading 9965 is rewritten to 9665: '996550123456' becomes '966550123456'.
            if (strNumber.StartsWith("9965"))
            {
                strNumber = strNumber.Remove(0, 4);
                strNumber = "9665" + strNumber;
            }

            // A bare nine-digit number starting with 5 gets the 966 prefix: '0550123456' is
            // '550123456' after zero stripping and becomes '966550123456'.
            if ((!strNumber.StartsWith("966")) & (strNumber.Length == 9) & (strNumber.StartsWith("5")))
                strNumber = "966" + strNumber;

            // Numbers starting with 9665 must be exactly 12 digits; any other number passes with 9
            // to 15 digits.
            if ((strNumber.StartsWith("9665")) & (strNumber.Length != 12))
                return false;

            if (strNumber.Length < 9)
                return false;
            if (strNumber.Length > 15)
                return false;

            return true;
        }
    }
}
