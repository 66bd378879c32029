/*
 * Builds one message box text from a title, advice and the exception's full ToString output, then
 * shows it with the caller's buttons, icon and default button and returns the user's choice.
 */
using System;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Shows an error to the user: the title, the advice and, under "Details", the exception.
	/// </summary>
	internal sealed class OBDELIXExceptionManager
	{
		private OBDELIXExceptionManager() {}

		internal enum UserErrorDefaultButton { Default = 0, Button1 = 1, Button2 = 2, Button3 = 3 }

		internal static DialogResult ShowDialog(string title, string advice, Exception e,
			MessageBoxButtons buttons, MessageBoxIcon icon, UserErrorDefaultButton defaultButton)
		{
			// Default and Button1 both leave the first button as the default; only Button2 and
			// Button3 change it.
			MessageBoxDefaultButton button = MessageBoxDefaultButton.Button1;
			if (defaultButton == UserErrorDefaultButton.Button2) button = MessageBoxDefaultButton.Button2;
			else if (defaultButton == UserErrorDefaultButton.Button3) button = MessageBoxDefaultButton.Button3;
			string text = title + Environment.NewLine + advice + Environment.NewLine + Environment.NewLine
				+ "Details:" + Environment.NewLine + e.ToString();
			return MessageBox.Show(text, "ObroVik .NET", buttons, icon, button);
		}
	}
}
