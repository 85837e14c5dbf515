/*
 * Shows an exception's message in a modal error box and ignores any further call made while one is
 * already being shown.
 */
using System;
using System.Diagnostics;
using System.Xml.Serialization;

namespace DorteRix.Controls.Bars
{
	internal class ExceptionHandler
	{
        private static Boolean pBusyDisplayingException = false;
		public ExceptionHandler()
		{
		}
        public static void Process(Exception exp)
        {
            if (!pBusyDisplayingException)
            {
                try
                {
                    pBusyDisplayingException = true;
					// Display here
					System.Windows.Forms.MessageBox.Show(exp.Message, "Error");
                }
                finally
                {
                    // Cleared in finally so a failing Show cannot leave later exceptions
                    // suppressed.
                    pBusyDisplayingException = false;
                }
            }
        }
	}
}
