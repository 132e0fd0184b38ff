using System;

namespace Evdavia.NET.Interfaces
{
	/// <summary>
	/// Description of a criteria or group parameter inside of a report.
	/// </summary>
	public interface IParameter
	{
		/// <summary>
		/// The report from which the parameter originationed from.
		/// </summary>
		IReport Report { get; }

		/// <summary>
		/// The report folder from which the report originationed from.
		/// </summary>
		IFolder Folder { get; }

		/// <summary>
		/// The Repository where the parameter was found.
		/// </summary>
		IRepository Repository { get; }

		/// <summary>
		/// The Application where the repository was found.
		/// </summary>
		IApplication Application { get; }

		/// <summary>
		/// The value assigned to the parameter prior to running a report.
		/// </summary>
		object Value { get; set; }

		/// <summary>
		/// The default value assigned to the parameter.
		/// </summary>
		object DefaultValue { get; set; }

		/// <summary>
		/// The data type on the report.
		/// </summary>
		long DataType { get; set; }

		/// <summary>
		/// A description of the data type.
		/// </summary>
		string DataTypeDescription { get; set; }

		/// <summary>
		/// Return the lookup content of a parameter.
		/// </summary>
		/// <returns>Array of string and object data types.</returns>
		object[] GetLookupData();

		/// <summary>
		/// Does the parameter have any lookups associated with it.
		/// </summary>
		bool HasLookup { get; set; }

		/// <summary>
		/// Is the parameter a date parameter? returns true when it is..
		/// </summary>
		bool IsDateLookup { get; set; }

		/// <summary>
		/// The ID of the operator. This tells us which operator to use when building the filter.
		/// </summary>
		int OperatorID { get; set; }

		/// <summary>
		/// The description of the operator when building the filter.
		/// eg: >,=,</<,<,>= etc.
		/// </summary>
		string OperatorDesc { get; set; }
	}
}
