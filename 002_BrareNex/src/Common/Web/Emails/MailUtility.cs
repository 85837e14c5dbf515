/*
 * Turns mail settings and messages into System.Net.Mail objects. Account builds an SmtpClient from
 * its host, port and optional credentials, and EmailMessage converts itself, recipients and
 * attachments included, into a MailMessage. MailUtility instead writes an unsent .eml file with
 * one attachment and opens it with the program that handles that file type, so the user finishes
 * and sends the email by hand. The file is written by calling internal System.Net.Mail members
 * through reflection, so this path depends on those members existing in the running framework.
 */
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Mail;
using System.Reflection;
using System.Text;
using System.Windows.Forms;

namespace BrareNex.Common.Web.Emails
{
    [Serializable]
    public class Account
    {
        public virtual short EmailAccountID { get; set; } = -1;
        public Recipient From { get; set; } = new Recipient();
        public virtual string ReplyTo { get; set; } = "";
        public virtual bool IsActive { get; set; } = true;
        public virtual bool AsyncMode { get; set; } = false;

        public virtual string Host { get; set; } = "";
        public virtual int Port { get; set; } = 587;
        public virtual string Username { get; set; } = "";
        public virtual string Password { get; set; } = "";
        public virtual string Domain { get; set; } = "";

        public Account()
        {
        }

        public virtual SmtpClient GetMailClient()
        {
            // The client uses network delivery with twice its default timeout. Credentials are set
            // only when Username is non-empty.
            var smtp = new SmtpClient(this.Host, this.Port) { DeliveryMethod = SmtpDeliveryMethod.Network };
            smtp.Timeout *= 2;
            if (!this.Username.IsEmpty())
                smtp.Credentials = new NetworkCredential(this.Username, this.Password, this.Domain);
            return smtp;
        }
    }

    [Serializable]
    public class EmailMessage
    {
        public long ID { get; set; } = -1;
        public string Subject { get; set; } = "";
        public string Message { get; set; } = "";
        public bool IsHtml { get; set; } = true;
        public Recipient From { get; set; } = new Recipient();
        public List<Recipient> To { get; } = new List<Recipient>();
        public List<Recipient> Cc { get; } = new List<Recipient>();
        public List<Recipient> Bcc { get; } = new List<Recipient>();
        public List<BrareNex.Libraries.File> Attachments { get; } = new List<BrareNex.Libraries.File>();

        public EmailMessage()
        {
        }

        public MailMessage ToMailMessage()
        {
            // Each field is copied into a new MailMessage, and recipients are mapped through
            // Recipient.ToAddress. Each attachment gets a MemoryStream over its GetContent bytes.
            // Disposing the returned message disposes those attachments as well.
            var msg = new MailMessage()
            {
                Subject = this.Subject,
                IsBodyHtml = this.IsHtml,
                Body = Message,
                From = this.From.ToAddress()
            };
            for (int i = 0; i < To.Count; i++)
            {
                msg.To.Add(To[i].ToAddress());
            }
            for (int i = 0; i < Cc.Count; i++)
            {
                msg.CC.Add(Cc[i].ToAddress());
            }
            for (int i = 0; i < Bcc.Count; i++)
            {
                msg.Bcc.Add(Bcc[i].ToAddress());
            }
            for (int i = 0; i < Attachments.Count; i++)
            {
                msg.Attachments.Add(new Attachment(new MemoryStream(this.Attachments[i].GetContent()), this.Attachments[i].Filename));
            }
            return msg;
        }
    }

    public static class MailUtility
    {
        public static void NewEmailWithAttachment(String Filename, byte[] FileContents, String MessageBody, string ToEmail = "")
        {
            // The bytes are wrapped in a MemoryStream attachment under the given name, and the
            // private overload writes the draft.
            NewEmailWithAttachment(new Attachment(new MemoryStream(FileContents), Filename), MessageBody, ToEmail);
        }

        public static void NewEmailWithAttachment(string AttachFilename, string MessageBody, string ToEmail = "")
        {
            // Attachment(path) opens the named file, so that file must exist when this is called.
            NewEmailWithAttachment(new Attachment(AttachFilename), MessageBody, ToEmail);
        }

        private static void NewEmailWithAttachment(Attachment File, string MessageBody, string ToEmail = "")
        {
            //Rename this file to .eml and open it with the desired program 
            MailMessage msg = new MailMessage();
            msg.IsBodyHtml = true;
            msg.Body = MessageBody;
            msg.Attachments.Add(File);
            // A placeholder sender is set here and later stripped from the written text.
            msg.From = new MailAddress("no-reply@mailer.example");
            if (!ToEmail.IsEmpty())
            {
                msg.To.Add(ToEmail);//Can add more
            }
            // GetTempFileName returns a fresh temp path ending in .tmp. Swapping the extension
            // gives an .eml name, which FileMode.Create then creates or overwrites.
            String filename = System.IO.Path.GetTempFileName().Replace(".tmp", ".eml");
            using (FileStream fs = System.IO.File.Open(filename, System.IO.FileMode.Create))
            {
                BinaryWriter sw = new BinaryWriter(fs);
                // The X-Unsent header goes ahead of the message, so mail programs that honour it
                // open the file as an editable draft.
                sw.Write(Encoding.UTF8.GetBytes("X-Unsent: 1" + Environment.NewLine));

                //Get the assembly and type for the internal class
                Assembly assembly = typeof(SmtpClient).Assembly;
                // MailWriter is internal. Its Stream constructor is reached by reflection and
                // given the same file stream, so the message lands after the header line.
                Type _mailWriterType = assembly.GetType("System.Net.Mail.MailWriter");

                //Get the constructor that takes a stream as its param.
                ConstructorInfo _mailWriterContructor = _mailWriterType.GetConstructor(BindingFlags.Instance | BindingFlags.NonPublic, null, new Type[] { typeof(System.IO.Stream) }, null);

                //Invoke the constructor getting an instance of the internal class.
                object _mailWriter = _mailWriterContructor.Invoke(new object[] { fs });

                //Get the method to send the message
                MethodInfo sendMethod = typeof(MailMessage).GetMethod("Send", BindingFlags.Instance | BindingFlags.NonPublic);
                // The internal MailMessage.Send writes the message through that writer. It runs
                // with the two true flags as its remaining arguments.
                sendMethod.Invoke(msg, BindingFlags.Instance | BindingFlags.NonPublic, null, new object[] { _mailWriter, true, true }, null);

                //Get a method to close the mail writer to finish the message.
                MethodInfo closeMethod = _mailWriter.GetType().GetMethod("Close", BindingFlags.Instance | BindingFlags.NonPublic);
                // Closing the writer completes the message in the stream. This must happen before
                // the using block disposes fs.
                closeMethod.Invoke(_mailWriter, BindingFlags.Instance | BindingFlags.NonPublic, null, new object[] { }, null);
            }

            /*Stop the no-reply sender address from being added to hidden email address*/
            String newtxt = System.IO.File.ReadAllText(filename);
            // Every occurrence of the placeholder is removed, not only the sender header. The text
            // is read and rewritten with File's default UTF-8 encoding.
            newtxt = newtxt.Replace("no-reply@mailer.example", "");
            System.IO.File.WriteAllText(filename, newtxt);
            // Process.Start on the path opens the file with the application registered for .eml
            // files. The file stays in the temp folder afterwards.
            System.Diagnostics.Process.Start(filename);
        }

        public static void NewEmailWithWorkbook(string AttachFilename)
        {
            // The body is fixed HTML naming Application.ProductName. No recipient is passed, so
            // the To field is filled in inside the draft.
            NewEmailWithAttachment(AttachFilename, "<p style=\"font-size: 12pt; font-family: Tahoma\">Please see the attached report in Excel</p><p style=\"font-size: 10pt; font-family: Tahoma\"><i>This email and report was generated and sent from <b>" + Application.ProductName + ".</i></b><p>");
        }
    }
}
