/*
 * Event sink for the explorer COM object. Quit and launch-task callbacks are forwarded to the
 * owning BieSession, which either releases the session or builds a task. All other callbacks are
 * ignored.
 */
namespace Sage.Erp100.Launcher.Bie {
	using System;

	using ObtaNor;

	internal class BieEvents : IExplorerEvents {
		private readonly BieSession _session;

		public BieEvents(BieSession session) {
			if (session == null) {
				throw new ArgumentNullException("session");
			}

			_session = session;
		}

		public void OnError(int errorNo, string errorMsg) {
		}

		public void OnLoad(int cardNo, int loadStatus) {
		}

		public void OnQuit() {
			_session.SessionOnQuit();
		}

		public void OnViewLoaded(string viewName) {
		}

		public void OnConnect(string user, string company) {
		}

		public void OnDisconnect() {
		}

		/// <summary>
		/// cursorDelay is passed by reference, so the value the session sets goes back to the
		/// explorer.
		/// </summary>
		public void OnLaunchTask(int id, string user, string password, string company, object dataValues, ref int cursorDelay) {
			_session.SessionOnLaunchTask(id, user, password, company, dataValues, ref cursorDelay);
		}
	}
}
