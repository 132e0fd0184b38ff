/*
 * Builds and shows a modal input dialog with a label, a text box and OK and Cancel buttons. The
 * typed text goes back to the caller through the ref parameter. The caller reads the returned
 * DialogResult to tell confirm from cancel.
 */
namespace Sage.Erp100.Launcher.CoreWebView
{
	using System;
	using DevExpress.XtraEditors;
	using System.Drawing;
	using System.Windows.Forms;

	/// <summary>
	/// CoreWebView: Prompt Form
	/// </summary>
	public class CoreWebViewPrompt
	{
		/// <summary>
		/// Get user input
		/// </summary>
		/// <param name="title">Form title</param>
		/// <param name="promptText">Prompt text</param>
		/// <param name="value">Prompt value</param>
		/// <returns>Dialog result</returns>
		public static System.Windows.Forms.DialogResult Show(string title, string promptText, ref string value)
		{
			SimpleButton simpleButton1 = new SimpleButton
			{
				Text = "OK",
				DialogResult = DialogResult.OK,
				Anchor = (AnchorStyles.Bottom | AnchorStyles.Right),
			};

			simpleButton1.SetBounds(231, 80, 75, 23);

			SimpleButton simpleButton2 = new SimpleButton
			{
				Text = "Cancel",
				DialogResult = DialogResult.Cancel,
				Anchor = (AnchorStyles.Bottom | AnchorStyles.Right)
			};

			simpleButton2.SetBounds(312, 80, 75, 23);

			TextEdit textEdit = new TextEdit
			{
				Text = value,
			};

			textEdit.SetBounds(10, 42, 372, 20);

			LabelControl labelControl = new LabelControl
			{
				Text = promptText,
				AutoSize = true,
			};

			labelControl.SetBounds(9, 20, 372, 13);

			XtraForm form = new XtraForm
			{
				Text = title,
				Font = SystemFonts.MessageBoxFont,
				ClientSize = new System.Drawing.Size(396, 120),
				FormBorderStyle = FormBorderStyle.FixedDialog,
				StartPosition = FormStartPosition.CenterParent,
				MinimizeBox = false,
				MaximizeBox = false,
				AcceptButton = simpleButton1,
				CancelButton = simpleButton2,
			};

			try
			{
				Application.EnableVisualStyles();
				form.Controls.AddRange(new Control[] { labelControl, textEdit, simpleButton1, simpleButton2 });
				// Sets the width to at least 400, or to 10 pixels past the auto-sized label's
				// right edge; a label ending at 500 gives 510.
				form.ClientSize = new Size(Math.Max(400, labelControl.Right + 10), form.ClientSize.Height);
				// Leaves a 10-pixel margin on each side of the text box.
				textEdit.Width = form.ClientSize.Width - 20;

				DialogResult result = form.ShowDialog();
				// Any result other than OK blanks the ref value, so a cancelled prompt never
				// returns the starting text.
				value = result == System.Windows.Forms.DialogResult.OK ? textEdit.Text : string.Empty;
				return result;
			}
			finally
			{
				// Disposes the form even when ShowDialog throws.
				form.Dispose();
			}
		}
	}
}
