/*
 * Builds the About dialog. The constructor reads optional overrides from a properties file into
 * AboutFormData, creates a UiState, and then fills the banner image, the product list, the license
 * list and the warning label, in that order. Product and license lines come from the state's
 * registry group, and the WebView2 line is appended after the product lines. The hyperlinks and
 * the System Info button start external launches, with the wait cursor shown only while each
 * launch call runs. The form previews keyboard input, so a letter sequence typed with Ctrl held
 * can open a credits page.
 */
using DevExpress.XtraEditors;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher.State;
using Sage.Erp100.Native;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.Win32;
using Sage.Erp100.Common.Interfaces;
using Microsoft.Web.WebView2.Core;

namespace Sage.Erp100.Launcher
{
	public class AboutForm : XtraForm
	{
		/// <summary>
		/// Letters that must be typed in order while Ctrl is held; each key code is compared with
		/// the character code of the letter at the current position.
		/// </summary>
		private const string EasterEgg = "SAGE";
		private readonly AboutFormData _aboutData;
		private readonly ILauncher     _launcher;
		private readonly UiState       _state;
		/// <summary>
		/// Stays null when the MSInfo registry key or its Path value is missing, and in that case
		/// the System Info button is disabled.
		/// </summary>
		private          string        _msSysInfoPath;
		/// <summary>
		/// Position in EasterEgg of the next expected letter; it is reset to 0 after a mismatch or
		/// after a full match.
		/// </summary>
		private          int           _easterEggIndex;
		private          IContainer components;
		private          ListBoxControl lbProduct;
		private          ListBoxControl lbLicense;
		private          HyperlinkLabelControl lblCompanyLink;
		private          HyperlinkLabelControl lblEULA;
		private          SimpleButton btnOK;
		private          SimpleButton btnSysInfo;
		private          LabelControl txtWarning;
		private          PictureBox imgProduct;

		private void CheckMsSysInfo()
		{
			// STEP 1: Check for existence of MsSysInfo
			using (RegistryKey lm = Registry.LocalMachine)
			{
				// OpenSubKey returns null when the key does not exist, so the null check below
				// lets machines without MSInfo fall through to the disabled button.
				using (RegistryKey mssysinfoKey = lm.OpenSubKey(@"Software\Microsoft\Shared Tools\MSInfo"))
				{
					if (mssysinfoKey != null)
						_msSysInfoPath = mssysinfoKey.GetValue("Path")?.ToString();
				}
			}
			// STEP 2: Show or hide MsSysInfo button
			if (_msSysInfoPath == null)
				btnSysInfo.Enabled = false;
		}

		private void LoadAboutImage()
		{
			imgProduct.AllowDrop = false;
			try
			{
				// A missing or unreadable about.png is only logged, and the box keeps the black
				// background set by the designer.
				imgProduct.Image = Image.FromFile(Path.Combine(PathingUtils.Images, "about.png"), true);
				imgProduct.BackColor = Color.Black;
				imgProduct.Update();
			}
			catch (Exception ex)
			{
				// if loading image fails, continue
				_launcher?.Logger.Error(@"Unable to load About image.", ex);
			}
		}

		private void LoadProductInfo()
		{
			// We NEED to allow HTML - otherwise our <b> tags won't work!
			lbProduct.AllowHtmlDraw = DevExpress.Utils.DefaultBoolean.True;

			// The caption is wrapped in <b> tags, which render as bold only because AllowHtmlDraw
			// was switched on above.
			lbProduct.Items.Add($"<b>{_state.RegistryGroup.FullCaption}</b>");
			lbProduct.Items.Add(@"Northwind Systems Ltd.");
			lbProduct.Items.Add(_state.RegistryGroup.Copyright);
			lbProduct.Items.Add(@""); // <--- add spacer item here.
			lbProduct.Items.Add(_state.RegistryGroup.ProductExtra);
			lbProduct.ItemAutoHeight = true;
			// unselect all items after load (remove highlight)
			lbProduct.UnSelectAll();
		}

		private void LoadWebView2Info()
		{
			try
			{
				// If this call throws, neither line below is added, so no stray blank spacer is
				// left at the end of the list.
				string version = CoreWebView2Environment.GetAvailableBrowserVersionString();
				lbProduct.Items.Add(@"");
				lbProduct.Items.Add($@"WebView2 version {version}");
			}
			catch
			{
				// Just catch it and proceed as normal
			}
			// Clears any highlight the new items may have caused, as LoadProductInfo does.
			lbProduct.UnSelectAll();
		}

		private void LoadLicenseInfo()
		{
			// We NEED to allow HTML - otherwise our <b> tags won't work!
			lbLicense.AllowHtmlDraw = DevExpress.Utils.DefaultBoolean.True;

			lbLicense.Items.Add(@"<b>This product is licensed to:</b>");
			lbLicense.Items.Add(@"");
			lbLicense.Items.Add(_state.RegistryGroup.Company);
			lbLicense.Items.Add($@"Customer Number: {_state.RegistryGroup.CustomerNumber}");
			lbLicense.Items.Add($@"Serial Number: {_state.RegistryGroup.SerialNumber}");
		}

		private void LoadWarningText()
		{
			txtWarning.BackColor = Color.Transparent;
			txtWarning.AutoSizeMode = LabelAutoSizeMode.None;
			txtWarning.Text = _aboutData.WarningText;
		}

		private void btnSysInfo_Click(object sender, EventArgs e)
		{
			WaitCursor.Show();
			try
			{
				// This only runs with a path set, because CheckMsSysInfo disables the button when
				// no path was found.
				NativeMethods.ShellExecute(IntPtr.Zero, @"open", _msSysInfoPath, null, @"", 5);
			}
			finally
			{
				WaitCursor.Hide();
			}
		}

		private void lblEULA_HyperlinkClick(object sender, EventArgs e)
		{
			WaitCursor.Show();
			try
			{
				// ALWAYS launch external for file.
				WebTask.LaunchExternal(PathingUtils.ResolvePath(@"{$launcher}\html\license.htm"));
			}
			finally
			{
				WaitCursor.Hide();
			}
		}

		private void lblCompanyLink_HyperlinkClick(object sender, EventArgs e)
		{
			WaitCursor.Show();
			try
			{
				// The URL is the mnuabt.txt override or, if none, the default from AboutFormData.
				WebTask.LaunchExternal(_aboutData.SageWebsiteUrl);
			}
			finally
			{
				WaitCursor.Hide();
			}
		}

		/// <summary>
		/// Example: Ctrl+S, Ctrl+A, Ctrl+G, Ctrl+E move the index 0→1→2→3→4; at 4, the string
		/// length, the index resets and the credits page opens. Presses without Ctrl, or with key
		/// codes below 65, leave the progress unchanged.
		/// </summary>
		private void OnKeyDown(object sender, KeyEventArgs e)
		{
			// ONLY Easter egg triggered by Ctrl + A-Z.
			if (!e.Control || (byte)e.KeyCode < 65)
				return;

			// see if EasterEgg got out of order
			if ((byte)e.KeyCode != EasterEgg[_easterEggIndex])
			{
				// A wrong letter restarts the sequence without checking that key against the first
				// letter, so Ctrl+S,A,S,A,G,E does not complete it.
				_easterEggIndex = 0;
				return;
			}

			// ---- as we iterate, we see if we have a complete EasterEgg
			_easterEggIndex++;

			if (_easterEggIndex == EasterEgg.Length)
			{
				// The index is reset before launching, so the sequence can be typed again.
				_easterEggIndex = 0;
				WebTask.LaunchInternal(
					PathingUtils.UrlFromPath(
						PathingUtils.ResolvePath(@"{$launcher}\html\credits.htm")));
			}
		}

		public AboutForm(ILauncher launcher)
		{
			// STEP 1: Set up
			InitializeComponent();
			_launcher      = launcher;
			_easterEggIndex = 0;
			_aboutData      = new AboutFormData();

			// STEP 2: Load defaults if we have them
			FileUtils.LoadPropertiesFromFile("mnuabt.txt", out Dictionary<string, string> properties);
			const string wt = "warningtext";
			const string sw = "sagewebsiteurl";
			// When a key is absent, the property's own getter default is assigned back, so the
			// visible text is the same either way.
			_aboutData.WarningText    = properties.ContainsKey(wt) ? properties[wt] : _aboutData.WarningText;
			_aboutData.SageWebsiteUrl = properties.ContainsKey(sw) ? properties[sw] : _aboutData.SageWebsiteUrl;

			// STEP 3: Grab important stuff
			_state = new UiState(true, false);

			// STEP 4: More setup
			CheckMsSysInfo();
			// These loaders use controls built by InitializeComponent and the _state created
			// above, so they must stay after both. LoadWebView2Info must follow LoadProductInfo so
			// that its line lands under the product text.
			LoadAboutImage();
			LoadProductInfo();

			try
			{
				// LoadWebView2Info already swallows a failed version lookup; this outer catch also
				// covers the list calls outside that inner try.
				LoadWebView2Info();
			}
			catch
			{
				// Not important to this form
			}
			LoadLicenseInfo();
			LoadWarningText();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AboutForm));
			this.lbProduct = new DevExpress.XtraEditors.ListBoxControl();
			this.lbLicense = new DevExpress.XtraEditors.ListBoxControl();
			this.lblCompanyLink = new DevExpress.XtraEditors.HyperlinkLabelControl();
			this.lblEULA = new DevExpress.XtraEditors.HyperlinkLabelControl();
			this.btnOK = new DevExpress.XtraEditors.SimpleButton();
			this.btnSysInfo = new DevExpress.XtraEditors.SimpleButton();
			this.txtWarning = new DevExpress.XtraEditors.LabelControl();
			this.imgProduct = new System.Windows.Forms.PictureBox();
			((System.ComponentModel.ISupportInitialize)(this.lbProduct)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.lbLicense)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.imgProduct)).BeginInit();
			this.SuspendLayout();
			// 
			// lbProduct
			// 
			this.lbProduct.Location = new System.Drawing.Point(12, 72);
			this.lbProduct.Name = "lbProduct";
			this.lbProduct.SelectionMode = System.Windows.Forms.SelectionMode.None;
			this.lbProduct.ShowFocusRect = false;
			this.lbProduct.Size = new System.Drawing.Size(553, 122);
			this.lbProduct.TabIndex = 0;
			// 
			// lbLicense
			// 
			this.lbLicense.Location = new System.Drawing.Point(12, 200);
			this.lbLicense.Name = "lbLicense";
			this.lbLicense.SelectionMode = System.Windows.Forms.SelectionMode.None;
			this.lbLicense.ShowFocusRect = false;
			this.lbLicense.Size = new System.Drawing.Size(553, 105);
			this.lbLicense.TabIndex = 2;
			// 
			// lblCompanyLink
			// 
			this.lblCompanyLink.Cursor = System.Windows.Forms.Cursors.Hand;
			this.lblCompanyLink.LineVisible = true;
			this.lblCompanyLink.Location = new System.Drawing.Point(456, 311);
			this.lblCompanyLink.Name = "lblCompanyLink";
			this.lblCompanyLink.Size = new System.Drawing.Size(83, 13);
			this.lblCompanyLink.TabIndex = 6;
			this.lblCompanyLink.Text = "Northwind on the Web";
			this.lblCompanyLink.HyperlinkClick += new DevExpress.Utils.HyperlinkClickEventHandler(this.lblCompanyLink_HyperlinkClick);
			// 
			// lblEULA
			// 
			this.lblEULA.Cursor = System.Windows.Forms.Cursors.Hand;
			this.lblEULA.LineVisible = true;
			this.lblEULA.Location = new System.Drawing.Point(12, 311);
			this.lblEULA.Name = "lblEULA";
			this.lblEULA.Size = new System.Drawing.Size(182, 13);
			this.lblEULA.TabIndex = 7;
			this.lblEULA.Text = "View the End-User License Agreement";
			this.lblEULA.HyperlinkClick += new DevExpress.Utils.HyperlinkClickEventHandler(this.lblEULA_HyperlinkClick);
			// 
			// btnOK
			// 
			this.btnOK.Appearance.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnOK.Appearance.Options.UseFont = true;
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Location = new System.Drawing.Point(433, 335);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(129, 26);
			this.btnOK.TabIndex = 8;
			this.btnOK.Text = "OK";
			// 
			// btnSysInfo
			// 
			this.btnSysInfo.Appearance.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnSysInfo.Appearance.Options.UseFont = true;
			this.btnSysInfo.Location = new System.Drawing.Point(433, 367);
			this.btnSysInfo.Name = "btnSysInfo";
			this.btnSysInfo.Size = new System.Drawing.Size(129, 26);
			this.btnSysInfo.TabIndex = 9;
			this.btnSysInfo.Text = "System Info...";
			this.btnSysInfo.Click += new System.EventHandler(this.btnSysInfo_Click);
			// 
			// txtWarning
			// 
			this.txtWarning.Appearance.BackColor = System.Drawing.Color.Transparent;
			this.txtWarning.Appearance.BackColor2 = System.Drawing.Color.Transparent;
			this.txtWarning.Location = new System.Drawing.Point(12, 330);
			this.txtWarning.MaximumSize = new System.Drawing.Size(340, 70);
			this.txtWarning.MinimumSize = new System.Drawing.Size(340, 70);
			this.txtWarning.Name = "txtWarning";
			this.txtWarning.Size = new System.Drawing.Size(340, 70);
			this.txtWarning.TabIndex = 10;
			this.txtWarning.Text = "Warning";
			// 
			// imgProduct
			// 
			this.imgProduct.BackColor = System.Drawing.Color.Black;
			this.imgProduct.Location = new System.Drawing.Point(13, 6);
			this.imgProduct.Name = "imgProduct";
			this.imgProduct.Size = new System.Drawing.Size(552, 60);
			this.imgProduct.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.imgProduct.TabIndex = 11;
			this.imgProduct.TabStop = false;
			// 
			// AboutForm
			// 
			this.AcceptButton = this.btnOK;
			this.Appearance.ForeColor = System.Drawing.Color.Gray;
			this.Appearance.Options.UseForeColor = true;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnOK;
			this.ClientSize = new System.Drawing.Size(577, 421);
			this.Controls.Add(this.imgProduct);
			this.Controls.Add(this.txtWarning);
			this.Controls.Add(this.btnSysInfo);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.lblEULA);
			this.Controls.Add(this.lblCompanyLink);
			this.Controls.Add(this.lbLicense);
			this.Controls.Add(this.lbProduct);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "AboutForm";
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "About";
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OnKeyDown);
			((System.ComponentModel.ISupportInitialize)(this.lbProduct)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.lbLicense)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.imgProduct)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}

	/// <summary>
	/// Holds the About dialog's website URL and warning text; each getter returns a built-in
	/// default while its field is null.
	/// </summary>
	public class AboutFormData
	{
		private string _sageWebsiteUrl;
		private string _warningText;

		public string SageWebsiteUrl
		{
			// Assigning null brings this default back.
			get => _sageWebsiteUrl ?? @"https://www.northwind.example/en-us/";
			set => _sageWebsiteUrl = value;
		}

		public string WarningText
		{
			get => _warningText ??
			       @"Warning: Copyright law and international treaties protect this computer program. Severe " +
			       @"civil and criminal penalties may result from unauthorized reproduction or distribution of " +
			       @"this program, or any portion of it. Northwind Systems Ltd. will prosecute to the maximum extent " +
			       @"possible under the law.";
			set => _warningText = value;
		}
	}
}
