/*
 * Contract for a notification template: a subject, a message, an HTML flag and an active flag.
 */
namespace BrareNex.Common.Web.Emails
{
    public interface INotificationTemplate
    {
        string Subject { get; set; }
        string Message { get; set; }
        bool IsHtml { get; set; }
        bool IsActive { get; set; }
    }
}
