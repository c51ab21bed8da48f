/*
 * Wraps System.Net.Mail to send one SMTP message built from values set on its properties, and
 * offers a static regex check of address format. Callers fill in the server, port, credentials,
 * addresses, subject, body and attachment paths, then call Send. Send builds the message and sends
 * it. A send failure is reported through the return value and ErrorMessage rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Mail;
using System.Text;
using System.Text.RegularExpressions;

namespace CalleTix
{
    public class clsEasyMail
    {
        //Properties
        public string ToName { get; set; }
        public string ToEmail { get; set; }
        public string FromName { get; set; }
        public string FromEmail { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public string Subject { get; set; }       
        public string BCCEmail { get; set; }     
        public string Body { get; set; }
        public Boolean UseSSL { get; set; }
        public Boolean UseHTML { get; set; }
        public string OutGoingServerName { get; set; }
        public int ServerPort { get; set; }
        public List<string> AttachmentList { get; set; }
        public string ErrorMessage { get; set; }

        //Constructor
        public clsEasyMail()
        {
            this.ToName = String.Empty;
            this.ToEmail = String.Empty;
            this.FromName = String.Empty;
            this.FromEmail = String.Empty;
            this.UserName = String.Empty;
            this.Password = String.Empty;
            this.Subject = String.Empty;
            this.Body = String.Empty;          
            // Port 25 is the standard SMTP port. The other strings start empty, while BCCEmail
            // stays null and UseSSL and UseHTML stay false.
            this.ServerPort = 25;
            this.OutGoingServerName = String.Empty;
            this.AttachmentList = new List<string>();
            this.ErrorMessage = String.Empty;
        }

        /// <summary>
        /// Returns true when the SMTP send succeeds; a send failure sets ErrorMessage and returns
        /// false. The addresses and attachments are built before the try block, so an empty or
        /// malformed FromEmail or ToEmail, or a missing attachment file, throws to the caller
        /// instead.
        /// </summary>
        public Boolean Send()
        {
            SmtpClient oSmtpClient = new SmtpClient(this.OutGoingServerName, this.ServerPort);

            MailAddress oFrom = new MailAddress(this.FromEmail, this.FromName, System.Text.Encoding.UTF8);
            MailAddress oTo = new MailAddress(this.ToEmail, this.ToName, System.Text.Encoding.UTF8);

            MailMessage oMailMessage = new MailMessage(oFrom, oTo);
            oMailMessage.Body = this.Body;
            oMailMessage.Subject = this.Subject;
            oMailMessage.BodyEncoding = System.Text.Encoding.UTF8;
            oMailMessage.SubjectEncoding = System.Text.Encoding.UTF8;
            if (!string.IsNullOrEmpty(this.BCCEmail)) oMailMessage.Bcc.Add(this.BCCEmail);

            foreach (var sAttachment in this.AttachmentList)
            {
                oMailMessage.Attachments.Add(new Attachment(sAttachment));
            }

            oSmtpClient.Credentials = new NetworkCredential(this.UserName, this.Password);
            oSmtpClient.EnableSsl = this.UseSSL;
            oMailMessage.IsBodyHtml = this.UseHTML;
            // Cleared before sending so a message from an earlier failed call doesn't remain after
            // a success.
            this.ErrorMessage = string.Empty;
            try
            {
                oSmtpClient.Send(oMailMessage);
            }
            catch (Exception ex)
            {
                this.ErrorMessage = ex.Message;
                return false;
            }
            finally
            {
                // Disposing the message also disposes its attachments, which releases their file
                // handles.
                oMailMessage.Dispose();
                oSmtpClient.Dispose();
            }
            return true;
        }

        public static bool isValidEmail(string inputEmail)
        {
            Regex re = new Regex(@"^([a-zA-Z0-9_\-\.]+)@((\[[0-9]{1,3}" +
                  @"\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([a-zA-Z0-9\-]+\" +
                  @".)+))([a-zA-Z]{2,}|[0-9]{1,3})(\]?)$");
            if (re.IsMatch(inputEmail))
                return (true);
            return (false);
        }
    }
}
