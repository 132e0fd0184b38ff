/*
 * Starts one of several reporting tools named by the first command-line argument. It either
 * launches the tool directly through the integration SDK's launcher, or first shows a sign-on form
 * that is given the integrator and a launch mode. Main gets the integrator from getIntegrator,
 * which unwraps load failures and returns null for one Win32 error code. Main then works out
 * whether sign-on can be bypassed from the argument's suffix, the security setting and the
 * tenanting feature flags. The bypass path applies fixed user and tenant defaults before
 * launching; otherwise the form runs the rest of the session through Application.Run.
 */
using System;
using System.Windows.Forms;
using Evdavia.NET.Integration.SDK;

namespace BISignOn
{
	static class Program
	{
		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		private static void Main(string[] args)
		{
			Application.EnableVisualStyles();
			Application.SetCompatibleTextRenderingDefault(false);

			string strArg;
			frmSignOn frmSignOnForm = null;
			Boolean boolNoAutoConn = false; // Do not connect automatically when dialog is loaded
			Evdavia.NET.Integration.SDK.Integrator ixmerixIntegrator = null;

			// Check for runtime arguments
			if (args.Length > 0)
			{
				// Only the first argument is read and any others are ignored; with no arguments
				// the Report Manager is chosen.
				strArg = args[0];
			}
			else
			{
				strArg = "RMNG";
			}

			// The suffix is removed wherever it appears, so "ADMIN:NOAUTOCONN" becomes "ADMIN"
			// before the switch.
			if (strArg.Contains(":NOAUTOCONN"))
			{
				strArg = strArg.Replace(":NOAUTOCONN", "");
				boolNoAutoConn = true; // never preauto Connect
			}

			try
			{
				// A thrown load failure is shown in a message box and the app exits; a null result
				// means the tolerated Win32 error, and the app exits without a message.
				ixmerixIntegrator = getIntegrator();
			}
			catch (Exception exState)
			{
				MessageBox.Show(exState.Message);
				Application.Exit();
				return;
			}

			if (ixmerixIntegrator == null)
			{
				Application.Exit();
				return;
			}

			Boolean boolSkipSignOn = !boolNoAutoConn;
			Boolean boolNoSecurity = ixmerixIntegrator.IsSecurityOn && strArg != "SEC";
			Boolean boolHideSignOn = ixmerixIntegrator.Specifics.FeautrueSupport.Tenanting
								     && ! ixmerixIntegrator.Specifics.FeautrueSupport.TenantCodeTiedToCatalogPath
									 && ! ixmerixIntegrator.Specifics.FeautrueSupport.TenantCodeTiedToDatabaseCatalog;
			// Sign-on is bypassed only when the suffix was given, security is off or the tool is
			// Security Manager, and tenanting is off or its tenant code is tied to a catalog path
			// or database catalog. Without the suffix boolSkipSignOn is true, so every tool goes
			// through the form. Example: "VWR:NOAUTOCONN" with security off and tenanting off
			// launches the viewer directly.
			Boolean boolNoSignOn = !boolSkipSignOn && !boolNoSecurity && !boolHideSignOn;
			if (boolNoSignOn)
			{
				// Applied before the switch so the values are already set when a tool is launched
				// directly.
				SetIntegratorDefaults(ixmerixIntegrator);
			}
			else if (! ixmerixIntegrator.Specifics.FeautrueSupport.Tenanting)
			{
			    // Set tenant overtly, just in case some integration doesn't auto default invalid tenant codes,
			    // subject of course to tenant code support feature flag.
			    ixmerixIntegrator.TenantCode = "DEFAULT";
			}

			// In each case the bypass path launches the tool at once and leaves frmSignOnForm
			// null. The sign-on path only builds the form, passing boolSkipSignOn, which is true
			// unless the suffix was given.
			switch (strArg)
			{
				case "RMNG": //Report Manager
					if (boolNoSignOn)
					{
						ixmerixIntegrator.Launcher.LaunchReportManager();
					}
					else
					{
						frmSignOnForm = new frmSignOn(ixmerixIntegrator, frmSignOn.eLaunchMode.eReportManager, boolSkipSignOn);
					}

					break;
				case "ADMIN": // Administrator module
					if (boolNoSignOn)
					{
						//only launch securitymanager if they have the correct license
						if (ixmerixIntegrator.AdminToolLicense())
						{
							ixmerixIntegrator.Launcher.LaunchAdministratorTool();
						}
						else
						{
							MessageBox.Show("You are not licensed to use the " + ixmerixIntegrator.Specifics.WhiteLabelling.AdministratorAlias + " module", "No license", MessageBoxButtons.OK, MessageBoxIcon.Information);
						}
					}
					else
					{
						frmSignOnForm = new frmSignOn(ixmerixIntegrator, frmSignOn.eLaunchMode.eAdminTool, boolSkipSignOn);
					}

					break;
				case "COMM":     // Community Explorer
					if (boolNoSignOn)
					{
						ixmerixIntegrator.Launcher.LaunchCommunity();
					}
					else
					{
						frmSignOnForm = new frmSignOn(ixmerixIntegrator, frmSignOn.eLaunchMode.eCommunity, boolSkipSignOn);
					}

					break;
				case "SEC":     // Security Manager
					if (boolNoSignOn)
					{
						ixmerixIntegrator.Launcher.LaunchSecurityManager(false, ixmerixIntegrator.Specifics.FeautrueSupport.ManuallyAddUsers, true);
					}
					else
					{
						frmSignOnForm = new frmSignOn(ixmerixIntegrator, frmSignOn.eLaunchMode.eSecurityManager, boolSkipSignOn);
					}

					break;
				case "VWR":     // Report Viewer
					if (boolNoSignOn)
					{
						ixmerixIntegrator.Launcher.LaunchViewer();
					}
					else
					{
						frmSignOnForm = new frmSignOn(ixmerixIntegrator, frmSignOn.eLaunchMode.eViewer, boolSkipSignOn);
					}

					break;
				case "OLAP": // OLAP Manager
					if (boolNoSignOn)
					{
						ixmerixIntegrator.Launcher.LaunchOLAPManager();
					}
					else
					{
						frmSignOnForm = new frmSignOn(ixmerixIntegrator, frmSignOn.eLaunchMode.eOlap, boolSkipSignOn);
					}

					break;

				case "LICMAN":
					// Don't connect on licence manager launch
					LaunchLicenseManager();
					ixmerixIntegrator = null;
					Application.Exit();
					return;

				case "ETL":     // ETL Manager
					if (boolNoSignOn)
					{
						ixmerixIntegrator.Launcher.LaunchETLManager();
					}
					else
					{
						frmSignOnForm = new frmSignOn(ixmerixIntegrator, frmSignOn.eLaunchMode.eETLManager, boolSkipSignOn);
					}

					break;

				// Any argument that matches no case label opens Report Manager, the same as
				// "RMNG".
				default: // Report Manager
					if (boolNoSignOn)
					{
						ixmerixIntegrator.Launcher.LaunchReportManager();
					}
					else
					{
						frmSignOnForm = new frmSignOn(ixmerixIntegrator, frmSignOn.eLaunchMode.eReportManager, boolSkipSignOn);
					}

					break;
			}

			// Only the sign-on path creates a form, so direct launches end Main here without
			// running a message loop.
			if (frmSignOnForm != null)
			{
				Application.Run(frmSignOnForm);
			}

			frmSignOnForm = null;
			ixmerixIntegrator = null;
		}

		private static void LaunchLicenseManager()
		{
			// A separate integrator is created and loaded here, independent of the one Main
			// obtained.
			var ixmerixIntegrator = new Evdavia.NET.Integration.SDK.Integrator();
			ixmerixIntegrator.LoadLicenseIntegrationLibrary();
			ixmerixIntegrator.Launcher.LaunchLicenseManager();
		}

		private static void HandleError(Exception ex)
		{
			MessageBox.Show(ex.Message, Properties.Resources.ErrorMsgTitle);
		}

		/// <summary>
		/// Returns a loaded integrator, returns null for the one tolerated Win32 error code, or
		/// rethrows the underlying exception for Main to display.
		/// </summary>
		private static Evdavia.NET.Integration.SDK.Integrator getIntegrator()
		{
			Evdavia.NET.Integration.SDK.Integrator ixmerixIntegratorInternal;

			try
			{
				ixmerixIntegratorInternal = new Evdavia.NET.Integration.SDK.Integrator();
				ixmerixIntegratorInternal.LoadLicenseIntegrationLibrary();
				// Reading the repository path inside the try means any exception it raises is
				// handled by the unwrapping below rather than surfacing later in Main.
				string repPath = ixmerixIntegratorInternal.Specifics.Repository.Path;

				return ixmerixIntegratorInternal;
			}
			catch (Exception exState)
			{
				Exception exCore;
				// Only one level of InnerException is unwrapped, so Main's message box shows the
				// inner error's text when there is one.
				if (exState.InnerException != null)
				{
					exCore = exState.InnerException;
				}
				else
				{
					exCore = exState;
				}

				if (exCore is System.ComponentModel.Win32Exception)
				{
					//Win32 Exception - See http://msdn2.microsoft.com/en-us/library/ms681385.aspx 
					if (((System.ComponentModel.Win32Exception)exCore).NativeErrorCode == -1147121405)
					{
						//This error occurs when launching a 32-bit program in a 64-bit pc, where there was no 32-bit talker.dll installed,
							//the items in the registry were still present though. Not critical as 32-bit Evdavia won't run in 64-bit
							return null;
					}
					else
					{
						throw exCore;
					}
				}
				else
				{
					throw exCore;
				}
			}
			finally
			{
				ixmerixIntegratorInternal = null;
			}
		}

		/// <summary>
		/// Fixed values for the bypass path: the user is always "NO_USER", and the tenant is set to
		/// "DEFAULT" only when tenanting is off.
		/// </summary>
		private static void SetIntegratorDefaults(Evdavia.NET.Integration.SDK.Integrator ixmerixIntegrator)
		{
			ixmerixIntegrator.SystemUser.User = "NO_USER";
			if (! ixmerixIntegrator.Specifics.FeautrueSupport.Tenanting)
			{
				ixmerixIntegrator.TenantCode = "DEFAULT";
			}
		}
	}
}
