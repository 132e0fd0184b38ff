/*
 * Holds one queued explorer request: its view, parameters and credentials. The company setter
 * stores CompanyUtils.CompanyCode of the value given.
 */
namespace Sage.Erp100.Launcher.Bie {
	using Common;

	public class BieView {
		private string _company;

		public string View { get; set; }
		public string User { get; set; }

		public string Company {
			get { return _company; }
			set { _company = CompanyUtils.CompanyCode(value); }
		}

		public string Parameters { get; set; }
		public string Password { get; set; }

        public BieView() { }
	}
}
