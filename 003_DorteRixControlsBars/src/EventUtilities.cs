/*
 * Invokes an event handler of one of three delegate types and skips a null handler. Any exception
 * the handler throws is caught and shown to the user in a message box titled with the event name,
 * instead of reaching the code that raised the event.
 */
using System;
using System.Xml.Serialization;
namespace DorteRix.Controls.Bars
{
	internal class EventUtilities
	{
		public EventUtilities()
		{
		}
		public static void FireEvent(string eventName, EventHandler eventHandler, object sender, EventArgs eventArgs)
		{
			if (eventHandler != null)
			{
                // Every handler in a multicast delegate runs inside this try, so one that throws
                // stops the rest from being called.
                try
                {
				    eventHandler(sender, eventArgs);
                }
                catch (Exception exp)
                {
                    EventUtilities.ShowExceptionMessage(eventName, exp);
                }
			}
		}
		public static void FireEvent(string eventName, SideBarItemEventHandler eventHandler, object sender, SideBarItemEventArgs eventArgs)
		{
			if (eventHandler != null)
			{
                try
                {
				    eventHandler(sender, eventArgs);
                }
                catch (Exception exp)
                {
                    EventUtilities.ShowExceptionMessage(eventName, exp);
                }
			}
		}
		public static void FireEvent(string eventName, CollapsingGroupPanelBodyBoundsChangedEventHandler eventHandler, object sender, CollapsingGroupPanelBodyBoundsChangedEventArgs eventArgs)
		{
			if (eventHandler != null)
			{
                try
                {
				    eventHandler(sender, eventArgs);
                }
                catch (Exception exp)
                {
                    EventUtilities.ShowExceptionMessage(eventName, exp);
                }
			}
        }
        private static void ShowExceptionMessage(string eventName, Exception exp)
        {
            string message = string.Format("The {0} event handler raised the following execption. Please correct this exception by fixing the event handler code.\n\r\n\r", eventName);
            // Shows the inner exception when there is one, otherwise the exception itself, in full
            // including its stack trace.
            string exceptionText = exp.InnerException != null ? exp.InnerException.ToString() : exp.ToString();
            System.Windows.Forms.MessageBox.Show(message + exceptionText, eventName + " event handler exception", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
        }
	}
}
