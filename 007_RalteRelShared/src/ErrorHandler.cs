using System;
using System.Windows.Forms;

namespace RalteRel.Shared
{
	/// <summary>
	/// Static class containing methods for centralized error
	/// handling.
	/// </summary>
	public sealed class ErrorHandler
	{
		#region Constructors

		// Don't want people creating instances of this class.
		private ErrorHandler()
		{
		}

		#endregion

		#region Static Methods

		/// <summary>
		/// Called to display user errors.
		/// </summary>
		/// <param name="message">The message to display.</param>
		public static void ShowUserError(string message)
		{
			// The caption is the product name from the entry assembly's attributes, so every error
			// box carries the application's own title.
			MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
		}

		/// <summary>
		/// Called to display user errors.
		/// </summary>
		/// <param name="owner">Object that owns the dialog.</param>
		/// <param name="message">The message to display.</param>
		public static void ShowUserError(IWin32Window owner, string message)
		{
			// Passing the owner keeps the box modal to that window and centred over it, instead of
			// possibly appearing behind it.
			MessageBox.Show(owner, message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
		}

		#endregion
	}
}
