/*
 * Wraps an endpoint reply as its raw data string plus a ResultInfo deserialized from the reply's
 * ResultInfo text; the parameterless constructor yields an empty string and a new ResultInfo. Also
 * holds string codes for sync actions and statuses.
 */
using System.Xml.Serialization;
using Sage.Sync.Meldevik.SNCEndpoint;
using Sage.Sync.Meldevik.Helpers;
using Sage.Sync.Meldevik.Xml;

namespace Sage.Sync.Meldevik.DataTypes {
	internal class ReturnValues {
		#region Properties

		public string ReturnedData { get; internal set; }
		public ResultInfo ResultInfo { get; private set; }

		#endregion

		#region Constructor

		/// <summary>
		/// The parameter type is fully qualified because this class has the same name as the
		/// endpoint type.
		/// </summary>
		public ReturnValues(Sage.Sync.Meldevik.SNCEndpoint.ReturnValues endpointResult) {
			ReturnedData = endpointResult.Data;
			ResultInfo = SerializationHelper.Deserialize<ResultInfo>(endpointResult.ResultInfo);
		}

		public ReturnValues() {
			ReturnedData = string.Empty;
			ResultInfo = new ResultInfo();
		}
		#endregion
	}

	internal static class SyncAction {
		public static string Get = "1";
		public static string Send = "2";
	}

	internal static class SyncStatus {
		public static string Processing = "-20150";
		public static string Complete = "-20151";
		public static string Error = "-20152";
		public static string Cancelled = "-20153";
	}
}
