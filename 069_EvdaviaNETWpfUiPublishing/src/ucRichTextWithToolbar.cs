/*
 * Provides a rich-text editor with a formatting toolbar: the constructor builds a Windows Forms
 * RichTextBox and hosts it in a WPF WindowsFormsHost, and every toolbar button and context-menu
 * item acts on that box's current selection. Caret moves flow back the other way through
 * richTextMain_SelectionChanged, which updates the font combo and the checked and enabled state of
 * the toggle buttons. getFontStyle then turns those toggles into the style applied by the bold,
 * italic, underline and font handlers. Keyboard and button pastes skip images and file lists and
 * strip picture and object groups out of RTF. Inserting a cell reference starts a RangeSelector on
 * the workbook given through ExcelBook, writes a CELLVALUE token at the caret once a range is
 * picked, and raises the activated and deactivated events around that session.
 */
using Evdavia.NET.ExcelRangeSelector;
using System;
using System.CodeDom.Compiler;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using System.Windows.Media;

namespace Evdavia.NET.WpfUi.Publishing
{
	public partial class ucRichTextWithToolbar : System.Windows.Controls.UserControl
	{
		/// <summary>
		/// Raised in btnInsertCellRef_Click just before the range selector asks the user for a
		/// range.
		/// </summary>
		public delegate void CellRangeSelectorActivatedEventHandler();

		/// <summary>
		/// Raised in _rangeSel_SelectionMade after the chosen reference has been inserted and the
		/// selector disposed.
		/// </summary>
		public delegate void CellRangeSelectorDeActivatedEventHandler();

		/// <summary>
		/// Signature used with Control.Invoke so InjectTextAtCursorLocation can run on the
		/// RichTextBox's own thread.
		/// </summary>
		private delegate void InjectTextAtCursorLocationDelegate(string value);

		/// <summary>
		/// The Windows Forms editor that all formatting, clipboard and undo commands act on;
		/// created in the constructor and placed in winFormsHostRTF.
		/// </summary>
		private System.Windows.Forms.RichTextBox _rtfMain;

		/// <summary>
		/// Only written through the ExcelBook setter and null until that is called; passed by ref
		/// to RangeSelector.UserSelectRange.
		/// </summary>
		private Microsoft.Office.Interop.Excel.Workbook _ExcelBook;
		/// <summary>
		/// Holds the selector only between btnInsertCellRef_Click and _rangeSel_SelectionMade,
		/// which disposes it and sets it back to null.
		/// </summary>
		private RangeSelector _rangeSel;

		/// <summary>
		/// Owner and icon source for the colour popup in btnSelectColour_Click; when null the popup
		/// is shown without an owner.
		/// </summary>
		private System.Windows.Forms.Form _mainForm;

		public System.Windows.Forms.RichTextBox rtfMain
		{
			get
			{
				return this._rtfMain;
			}
		}

		/// <summary>
		/// Exposes the toolbar's cell-reference button to the hosting code.
		/// </summary>
		public System.Windows.Controls.Button InsertCellRefButton
		{
			get
			{
				return this.btnInsertCellRef;
			}
		}

		public event ucRichTextWithToolbar.CellRangeSelectorActivatedEventHandler CellRangeSelectorActivated;

		public event ucRichTextWithToolbar.CellRangeSelectorDeActivatedEventHandler CellRangeSelectorDeActivated;

		/// <summary>
		/// Write-only: the workbook handed to the range selector on the next cell-reference insert.
		/// </summary>
		public Microsoft.Office.Interop.Excel.Workbook ExcelBook
		{
			set
			{
				this._ExcelBook = value;
			}
		}

        public ucRichTextWithToolbar()
		{
			this.InitializeComponent();
			try
			{
				// The combo is filled and its initial font selected before SelectionChanged is
				// subscribed, so that first selection does not run comboFont_SelectionChanged
				// against the new editor.
				this.comboFont.ItemsSource = Fonts.SystemFontFamilies;
                this.SetComboFont(modCommon.GetSegoeFont());
				this.comboFont.SelectionChanged += new SelectionChangedEventHandler(this.comboFont_SelectionChanged);
				this._rtfMain = new System.Windows.Forms.RichTextBox();
				this._rtfMain.SelectionChanged += new EventHandler(this.richTextMain_SelectionChanged);
				this._rtfMain.Font = modCommon.GetSegoeFont();
				// Right-click menu with Cut, Copy, Paste and an Insert submenu, built by
				// GetContextMenu.
				this._rtfMain.ContextMenu = this.GetContextMenu();
				// Intercepts Ctrl+V so keyboard pastes follow the same filtering as the Paste
				// button.
				this._rtfMain.KeyDown += new System.Windows.Forms.KeyEventHandler(this._rtfMain_KeyDown);
				this.winFormsHostRTF.Child = this._rtfMain;
				base.Loaded += new RoutedEventHandler(this.ucRichTextWithToolbar_Loaded);
			}
			catch (Exception ex)
			{
				// A failure anywhere above goes to the shared handler, so a later step such as
				// creating _rtfMain may not have run.
				modCommon.AppErrorHandler(ex);
			}
		}

		private void ucRichTextWithToolbar_Loaded(object sender, RoutedEventArgs e)
		{
			// Each tooltip is looked up by resource key in LangResource, with an English text
			// passed as the second argument.
			this.btnCut.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_CUT_TOOLTIP", "Cut");
			this.btnCopy.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_COPY_TOOLTIP", "Copy");
			this.btnPaste.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_PASTE_TOOLTIP", "Paste");
			this.btnInsertCellRef.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_CELLREF_TOOLTIP", "Cell Reference");
			this.btnUndo.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_UNDO_TOOLTIP", "Undo");
			this.btnRedo.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_REDO_TOOLTIP", "Redo");
			this.btnBold.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_BOLD_TOOLTIP", "Bold");
			this.btnItalic.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_ITALIC_TOOLTIP", "Italic");
			this.btnUnderline.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_UNDERLINE_TOOLTIP", "Underline");
			this.btnIncreaseSize.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_INCREASESIZE_TOOLTIP", "Grow Font");
			this.btnDecreaseSize.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_DECREASESIZE_TOOLTIP", "Shrink Font");
			this.btnBullets.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_BULLETS_TOOLTIP", "Bullets");
			this.btnALeft.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_ALIGNLEFT_TOOLTIP", "Align Left");
			this.btnACenter.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_ALIGNCENTER_TOOLTIP", "Align Center");
			this.btnARight.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_ALIGNRIGHT_TOOLTIP", "Align Right");
			this.btnIncreaseIndent.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_ALIGNRIGHT_INCREASEINDENT", "Increase Indent");
			this.btnDecreaseIndent.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_ALIGNRIGHT_DECREASEINDENT", "Decrease Indent");
		}

		private void _rtfMain_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// Only the Control modifier is checked, so Ctrl+Shift+V also enters the paste handling
			// below.
			if (!e.Control || e.KeyCode != Keys.V)
			{
				return;
			}
			// Images and file lists are swallowed: marking the key handled stops the RichTextBox
			// from pasting them and nothing is inserted.
			if (System.Windows.Clipboard.ContainsImage() || System.Windows.Clipboard.ContainsFileDropList())
			{
				e.Handled = true;
				return;
			}
			// RTF is inserted by hand with embedded objects removed; any other clipboard content
			// falls through to the box's default Ctrl+V paste.
			if (System.Windows.Clipboard.ContainsData(System.Windows.DataFormats.Rtf))
			{
				// The clipboard RTF is loaded into a throwaway RichTextBox and read back from it
				// before stripping, then that box is disposed.
				System.Windows.Forms.RichTextBox richTextBox = new System.Windows.Forms.RichTextBox();
				richTextBox.Rtf = (string)System.Windows.Clipboard.GetData(System.Windows.DataFormats.Rtf);
				this._rtfMain.SelectedRtf = this.removeRtfObjects(richTextBox.Rtf);
                richTextBox.Dispose();
				e.Handled = true;
			}
		}

		/// <summary>
		/// Removes every RTF group that starts with {\pict or {\object, including its nested
		/// groups, by counting braces. For example "a{\pict{\x}b}c" matches at index 1, the scan
		/// reaches depth 0 at the brace at index 12, twelve characters are removed and "ac" is
		/// left.
		/// </summary>
		private string removeRtfObjects(string rtf)
		{
			string pattern = "\\{\\\\pict|\\{\\\\object";
			Match match = Regex.Match(rtf, pattern);
			while (match.Success)
			{
				int depth = 1;
				// Starts just past the opening "{\" of the match; that brace is already counted,
				// which is why depth starts at 1.
				int position = match.Index + 2;
				while (position <= rtf.Length)
				{
					if (rtf[position] == '{')
					{
						depth++;
					}
					else if (rtf[position] == '}')
					{
						depth--;
					}
					if (depth == 0)
					{
						// Removes from the opening brace through the matching closing brace,
						// inclusive.
						rtf = rtf.Remove(match.Index, position - match.Index + 1);
						break;
					}
					position++;
				}
				// Searches again from the start of the shortened text, so the loop ends only once
				// no picture or object group is left.
				match = Regex.Match(rtf, pattern);
			}
			return rtf;
		}

		/// <summary>
		/// Each command item forwards to the matching toolbar handler; the "-" entry is the Windows
		/// Forms separator between the clipboard items and the Insert submenu.
		/// </summary>
		private System.Windows.Forms.ContextMenu GetContextMenu()
		{
			System.Windows.Forms.ContextMenu contextMenu = new System.Windows.Forms.ContextMenu();
			System.Windows.Forms.MenuItem menuItem = new System.Windows.Forms.MenuItem(LangResource.GetResValue("PUBLISHUI_UCRICHTEXTWITHTOOLBAR_GETCONTEXTMENU_CUT", "Cut"));
			menuItem.Click += new EventHandler(this.cut_Click);
			System.Windows.Forms.MenuItem menuItem2 = new System.Windows.Forms.MenuItem(LangResource.GetResValue("PUBLISHUI_UCRICHTEXTWITHTOOLBAR_GETCONTEXTMENU_COPY", "Copy"));
			menuItem2.Click += new EventHandler(this.copy_Click);
			System.Windows.Forms.MenuItem menuItem3 = new System.Windows.Forms.MenuItem(LangResource.GetResValue("PUBLISHUI_UCRICHTEXTWITHTOOLBAR_GETCONTEXTMENU_PASTE", "Paste"));
			menuItem3.Click += new EventHandler(this.paste_Click);
			System.Windows.Forms.MenuItem menuItem4 = new System.Windows.Forms.MenuItem(LangResource.GetResValue("PUBLISHUI_UCRICHTEXTWITHTOOLBAR_GETCONTEXTMENU_INSERT", "Insert"));
			System.Windows.Forms.MenuItem menuItem5 = new System.Windows.Forms.MenuItem(LangResource.GetResValue("PUBLISHUI_UCRICHTEXTWITHTOOLBAR_GETCONTEXTMENU_CELL_REFERENCE", "Cell Reference"));
			menuItem5.Click += new EventHandler(this.cellRef_Click);
			menuItem4.MenuItems.Add(menuItem5);
			contextMenu.MenuItems.Add(menuItem);
			contextMenu.MenuItems.Add(menuItem2);
			contextMenu.MenuItems.Add(menuItem3);
			contextMenu.MenuItems.Add("-");
			contextMenu.MenuItems.Add(menuItem4);
			return contextMenu;
		}

		/// <summary>
		/// The context-menu handlers below pass the MenuItem as sender and a new RoutedEventArgs
		/// into the toolbar handlers, so both routes share one implementation.
		/// </summary>
		private void cellRef_Click(object sender, EventArgs e)
		{
			try
			{
				this.btnInsertCellRef_Click(sender, new RoutedEventArgs());
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void paste_Click(object sender, EventArgs e)
		{
			try
			{
				this.btnPaste_Click(sender, new RoutedEventArgs());
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void copy_Click(object sender, EventArgs e)
		{
			try
			{
				this.btnCopy_Click(sender, new RoutedEventArgs());
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void cut_Click(object sender, EventArgs e)
		{
			try
			{
				this.btnCut_Click(sender, new RoutedEventArgs());
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void comboFont_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			try
			{
				// Runs only when a font was actually chosen; clearing the combo from
				// richTextMain_SelectionChanged adds no item and so changes nothing here.
				if (e.AddedItems.Count > 0)
				{
					string source = ((System.Windows.Media.FontFamily)e.AddedItems[0]).Source;
					// Used when the selection mixes fonts and SelectionFont is null; otherwise the
					// current size is kept.
					float size = 8.5f;
					if (this._rtfMain.SelectionFont != null)
					{
						size = this._rtfMain.SelectionFont.Size;
					}
					// The style comes from the Bold, Italic and Underline toggles via
					// getFontStyle, not from the selected text's own style.
					this._rtfMain.SelectionFont = new System.Drawing.Font(source, size, this.getFontStyle());
					// Re-enables the style buttons, which richTextMain_SelectionChanged may have
					// disabled for a mixed-font selection.
					this.toggleButtonsEnabled(true);
					this._rtfMain.Focus();
				}
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		/// <summary>
		/// Selects the system family whose Source equals the font's name; when none matches, the
		/// combo's selection and tooltip stay as they were.
		/// </summary>
		private void SetComboFont(System.Drawing.Font font)
		{
			foreach (object item in Fonts.SystemFontFamilies)
			{
				System.Windows.Media.FontFamily fontFamily = (System.Windows.Media.FontFamily)item;
				if (fontFamily.Source == font.Name)
				{
					this.comboFont.SelectedValue = fontFamily;
					this.comboFont.ToolTip = fontFamily.Source;
					break;
				}
			}
		}

		/// <summary>
		/// Applies the last colour chosen through btnSelectColour_Click, which stores it as the
		/// button's foreground brush; all four channels, alpha included, are copied to the Windows
		/// Forms colour.
		/// </summary>
		private void btnApplyColour_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				System.Windows.Media.Color color = ((SolidColorBrush)this.btnApplyColour.Foreground).Color;
				// Skipped when the selection mixes fonts.
				if (this._rtfMain.SelectionFont != null)
				{
					this._rtfMain.SelectionColor = System.Drawing.Color.FromArgb((int)color.A, (int)color.R, (int)color.G, (int)color.B);
				}
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		public void setMainForm(System.Windows.Forms.Form form)
		{
			this._mainForm = form;
		}

		private void btnSelectColour_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				// The mouse's screen position minus its offset inside tBtnSelectColour gives the
				// button's screen origin. Adding the button's size and 1 places the popup just
				// past its bottom-right corner, then the split border's width is subtracted from
				// the left. For example mouse X 500, offset 10, width 20 and border 30 give 20 -
				// 10 + 500 + 1 - 30 = 481.
				System.Drawing.Point mousePosition = System.Windows.Forms.Control.MousePosition;
				System.Windows.Point position = Mouse.GetPosition(this.tBtnSelectColour);
				int left = (int)(this.tBtnSelectColour.ActualWidth - position.X + mousePosition.X) + 1;
				left -= (int)this.borderSplit.ActualWidth;
				int top = (int)(this.tBtnSelectColour.ActualHeight - position.Y + mousePosition.Y) + 1;
				fmPopupColour fmPopupColour = new fmPopupColour();
				fmPopupColour.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
				fmPopupColour.Left = left;
				fmPopupColour.Top = top;
				if (this._mainForm != null)
				{
					fmPopupColour.Icon = this._mainForm.Icon;
					fmPopupColour.ShowDialog(this._mainForm);
				}
				else
				{
					fmPopupColour.ShowDialog();
				}
				// Cancelling the popup leaves both the button brush and the text colour as they
				// were.
				if (fmPopupColour.DialogResult == System.Windows.Forms.DialogResult.OK)
				{
					string selectedColorString = fmPopupColour.SelectedColorString;
					if (selectedColorString != null)
					{
						// The full string sets the button brush so that btnApplyColour_Click can
						// reuse the colour later.
						System.Windows.Media.Color color = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString(selectedColorString);
						this.btnApplyColour.Foreground = new SolidColorBrush(color);
						// Drops the two characters after the leading one; a string such as
						// #FF112233 becomes #112233, which ColorTranslator.FromHtml reads as an
						// RGB colour.
						string selectedFontColor = selectedColorString.Substring(0, 1) + selectedColorString.Substring(3);
						if (this._rtfMain.SelectionFont != null)
						{
							System.Drawing.Color color2 = ColorTranslator.FromHtml(selectedFontColor);
							this._rtfMain.SelectionColor = color2;
						}
					}
				}
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		/// <summary>
		/// Same flow as btnSelectColour_Click, but the popup opens without owner or manual position
		/// and updates btnFontColour's brush.
		/// </summary>
		private void btnFontColour_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				fmPopupColour fmPopupColour = new fmPopupColour();
				fmPopupColour.ShowDialog();
				if (fmPopupColour.DialogResult == System.Windows.Forms.DialogResult.OK)
				{
					string selectedColorString = fmPopupColour.SelectedColorString;
					if (selectedColorString != null)
					{
						System.Windows.Media.Color color = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString(selectedColorString);
						this.btnFontColour.Foreground = new SolidColorBrush(color);
						string text = selectedColorString.Substring(0, 1) + selectedColorString.Substring(3);
						if (this._rtfMain.SelectionFont != null)
						{
							System.Drawing.Color color2 = ColorTranslator.FromHtml(text);
							this._rtfMain.SelectionColor = color2;
						}
					}
				}
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		/// <summary>
		/// Setting SelectedText replaces the current selection, or inserts at the caret when
		/// nothing is selected.
		/// </summary>
		private void InjectTextAtCursorLocation(string value)
		{
			this._rtfMain.SelectedText = value;
		}

		/// <summary>
		/// Control.Invoke runs the insert on the thread that owns _rtfMain and waits for it to
		/// finish, so callers on other threads can use it.
		/// </summary>
		public void InjectTextAtCursorLocationThreadSafe(string value)
		{
			this._rtfMain.Invoke(new ucRichTextWithToolbar.InjectTextAtCursorLocationDelegate(this.InjectTextAtCursorLocation), new object[]
			{
				value
			});
		}

		/// <summary>
		/// Only the colour and character-style buttons are switched; the font combo, bullets,
		/// alignment and indent buttons stay enabled.
		/// </summary>
		private void toggleButtonsEnabled(bool setTo)
		{
			this.btnApplyColour.IsEnabled = setTo;
			this.tBtnSelectColour.IsEnabled = setTo;
			this.btnBold.IsEnabled = setTo;
			this.btnItalic.IsEnabled = setTo;
			this.btnUnderline.IsEnabled = setTo;
			this.btnIncreaseSize.IsEnabled = setTo;
			this.btnDecreaseSize.IsEnabled = setTo;
		}

		/// <summary>
		/// Mirrors the caret's formatting into the toolbar each time the selection moves.
		/// </summary>
		private void richTextMain_SelectionChanged(object sender, EventArgs e)
		{
			try
			{
				this.toggleButtonsEnabled(true);
				System.Drawing.Font selectionFont = this._rtfMain.SelectionFont;
				// SelectionFont is null when the selection spans text with different fonts.
				if (selectionFont != null)
				{
					// Showing the caret's font must not run the combo handler, which would rewrite the
					// text with the toggles' previous style.
					this.comboFont.SelectionChanged -= new SelectionChangedEventHandler(this.comboFont_SelectionChanged);
					this.SetComboFont(selectionFont);
					this.comboFont.SelectionChanged += new SelectionChangedEventHandler(this.comboFont_SelectionChanged);
					this.btnBold.IsChecked = new bool?(selectionFont.Bold);
					this.btnItalic.IsChecked = new bool?(selectionFont.Italic);
					this.btnUnderline.IsChecked = new bool?(selectionFont.Underline);
				}
				else if (this._rtfMain.SelectionType == (RichTextBoxSelectionTypes.Text | RichTextBoxSelectionTypes.MultiChar))
				{
					this.comboFont.SelectedItem = null;
					this.btnBold.IsChecked = new bool?(false);
					this.btnItalic.IsChecked = new bool?(false);
					this.btnUnderline.IsChecked = new bool?(false);
					this.toggleButtonsEnabled(false);
				}
				// Bullet and alignment states are refreshed in every case, including mixed-font
				// selections.
				this.btnBullets.IsChecked = new bool?(this._rtfMain.SelectionBullet);
				this.btnALeft.IsChecked = new bool?(this._rtfMain.SelectionAlignment == System.Windows.Forms.HorizontalAlignment.Left);
				this.btnACenter.IsChecked = new bool?(this._rtfMain.SelectionAlignment == System.Windows.Forms.HorizontalAlignment.Center);
				this.btnARight.IsChecked = new bool?(this._rtfMain.SelectionAlignment == System.Windows.Forms.HorizontalAlignment.Right);
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnCut_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				this._rtfMain.Cut();
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnCopy_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				this._rtfMain.Copy();
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnPaste_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				// Images and file lists are ignored, but focus still returns to the editor.
				if (!System.Windows.Clipboard.ContainsImage() && !System.Windows.Clipboard.ContainsFileDropList())
				{
					if (System.Windows.Clipboard.ContainsData(System.Windows.DataFormats.Rtf))
					{
						System.Windows.Forms.RichTextBox richTextBox = new System.Windows.Forms.RichTextBox();
						richTextBox.Rtf = (string)System.Windows.Clipboard.GetData(System.Windows.DataFormats.Rtf);
						// Same stripping as the Ctrl+V path in _rtfMain_KeyDown; non-RTF content
						// uses the box's own Paste.
						this._rtfMain.SelectedRtf = this.removeRtfObjects(richTextBox.Rtf);
						richTextBox.Dispose();
					}
					else
					{
						this._rtfMain.Paste();
					}
				}
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnUndo_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				this._rtfMain.Undo();
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnRedo_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				this._rtfMain.Redo();
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		/// <summary>
		/// The new style is built from all three toggle states through getFontStyle, so clicking
		/// Bold also reapplies italic and underline as the toggles show them; family and size come
		/// from the current SelectionFont.
		/// </summary>
		private void btnBold_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				if (this._rtfMain.SelectionFont != null)
				{
					this._rtfMain.SelectionFont = new System.Drawing.Font(this._rtfMain.SelectionFont, this.getFontStyle());
				}
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnItalic_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				if (this._rtfMain.SelectionFont != null)
				{
					this._rtfMain.SelectionFont = new System.Drawing.Font(this._rtfMain.SelectionFont, this.getFontStyle());
				}
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnUnderline_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				if (this._rtfMain.SelectionFont != null)
				{
					this._rtfMain.SelectionFont = new System.Drawing.Font(this._rtfMain.SelectionFont, this.getFontStyle());
				}
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnIncreaseSize_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				// Mixed-font selections (null SelectionFont) are left unchanged, for both size
				// buttons.
				if (this._rtfMain.SelectionFont != null)
				{
					System.Drawing.Font selectionFont = this._rtfMain.SelectionFont;
					// One point per click, keeping family and style, for example 10 becomes 11.
					float size = selectionFont.Size + 1f;
					System.Drawing.Font selectionFont2 = new System.Drawing.Font(selectionFont.FontFamily, size, selectionFont.Style);
					this._rtfMain.SelectionFont = selectionFont2;
				}
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnDecreaseSize_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				if (this._rtfMain.SelectionFont != null)
				{
					System.Drawing.Font selectionFont = this._rtfMain.SelectionFont;
					float size = selectionFont.Size - 1f;
					System.Drawing.Font selectionFont2 = new System.Drawing.Font(selectionFont.FontFamily, size, selectionFont.Style);
					this._rtfMain.SelectionFont = selectionFont2;
				}
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnBullets_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				// Flips bullets for the selected paragraphs based on the current SelectionBullet
				// value.
				this._rtfMain.SelectionBullet = !this._rtfMain.SelectionBullet;
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnALeft_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				this._rtfMain.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Left;
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnACenter_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				this._rtfMain.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Center;
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnARight_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				this._rtfMain.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Right;
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnIncreaseIndent_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				// Moves the selected paragraphs by 10 pixels per click; the decrease button
				// subtracts the same step.
				this._rtfMain.SelectionIndent += 10;
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void btnDecreaseIndent_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				this._rtfMain.SelectionIndent -= 10;
				this._rtfMain.Focus();
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		/// <summary>
		/// Creates a new RangeSelector for every request and hooks its SelectionMade before raising
		/// CellRangeSelectorActivated and starting the user's range pick.
		/// </summary>
		private void btnInsertCellRef_Click(object sender, RoutedEventArgs e)
		{
			try
			{
                this._rangeSel = new RangeSelector();
				this._rangeSel.SelectionMade += new RangeSelector.SelectionMadeEventHandler(this._rangeSel_SelectionMade);
				this.CellRangeSelectorActivated.Invoke();
				// Passes the workbook last given through ExcelBook, by reference.
				this._rangeSel.UserSelectRange(ref this._ExcelBook);
			}
			catch (Exception ex)
			{
				modCommon.AppErrorHandler(ex);
			}
		}

		private void _rangeSel_SelectionMade(string SheetName, string RangeName, string RangeFriendlyName)
		{
			// Builds the token from the sheet and range names, for example sheet Sheet1 and range
			// $B$2 give "[CELLVALUE(Sheet1!$B$2)]", and replaces the editor's selection with it.
			this.InjectTextAtCursorLocation(string.Concat(new string[]
			{
				"[CELLVALUE(",
				SheetName,
				"!",
				RangeName,
				")]"
			}));
			// The selector is released and disposed only after the text is inserted, then cleared
			// so the next request starts fresh.
			this._rangeSel.ReleaseForm();
			this._rangeSel.Dispose();
			this._rangeSel = null;
			this.CellRangeSelectorDeActivated.Invoke();
		}

		/// <summary>
		/// Combines the three toggle states into one FontStyle, giving the same result as OR-ing
		/// the flags for the checked toggles. For example Bold and Underline checked give Bold,
		/// then Italic is skipped and the underline step turns Bold into Bold | Underline.
		/// </summary>
		private System.Drawing.FontStyle getFontStyle()
		{
			System.Drawing.FontStyle result = System.Drawing.FontStyle.Regular;
			if (this.btnBold.IsChecked.Value)
			{
				result = System.Drawing.FontStyle.Bold;
			}
			if (this.btnItalic.IsChecked.Value)
			{
				if (result == System.Drawing.FontStyle.Bold)
				{
					result = (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic);
				}
				else
				{
					result = System.Drawing.FontStyle.Italic;
				}
			}
			// Each branch adds Underline to whichever of the four possible results the bold and
			// italic steps produced.
			if (this.btnUnderline.IsChecked.Value)
			{
				if (result == System.Drawing.FontStyle.Bold)
				{
					result = (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline);
				}
				else if (result == (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic))
				{
					result = (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic | System.Drawing.FontStyle.Underline);
				}
				else if (result == System.Drawing.FontStyle.Italic)
				{
					result = (System.Drawing.FontStyle.Italic | System.Drawing.FontStyle.Underline);
				}
				else
				{
					result = System.Drawing.FontStyle.Underline;
				}
			}
			return result;
		}
	}
}
