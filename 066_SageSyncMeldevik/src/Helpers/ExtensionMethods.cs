/*
 * Adds helpers to the result and driver data types. They record errors and exceptions into a
 * ResultInfo, validate a DriverInfo and each of its drivers, and read status and severity back as
 * enums. Adding any error marks the whole result as a failed, error-level outcome.
 */
using Sage.Sync.Meldevik.DataTypes;
using Sage.Sync.Meldevik.Xml;
using System;

namespace Sage.Sync.Meldevik.Helpers
{
    internal static class ExtensionMethods
    {
        /// <summary>
        /// Status and Severity are overwritten before the error is appended, so one error is enough
        /// to mark the result failed; each error is tagged with the source "Client".
        /// </summary>
        public static void AddError(this ResultInfo info, Int64 ErrNumber, string ErrDescription, string CallStack)
        {
            info.Status = (int)ResultStatus.Fail;
            info.Severity = (int)ResultSeverity.Error;

            try
            {
                var error = new Error();
                error.ErrorId = ErrNumber.ToString();
                error.ErrorDescription = ErrDescription;
                error.CallStack = CallStack;
                error.Source = "Client";

                info.Errors.Add(error);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }


        /// <summary>
        /// An AggregateException adds only its inner exceptions, recursively; any other exception
        /// adds one error per link of its InnerException chain, outermost first, with HResult as
        /// the id. An IOException wrapping a FormatException adds two errors.
        /// </summary>
        public static void AddException(this ResultInfo info, Exception e)
        {
            if (e is AggregateException)
            {
                foreach (Exception innerException in ((AggregateException)e).InnerExceptions)
                    AddException(info, innerException);
                return;
            }

            while (e != null)
            {
                AddError(info, e.HResult, e.Message, string.Empty);
                e = e.InnerException;
            }
        }

        /// <summary>
        /// Throws ArgumentNullException naming the first missing field; a null or empty driver list
        /// fails as "Drivers", and drivers are then checked in order.
        /// </summary>
        public static void Validate(this DriverInfo info)
        {
            if (string.IsNullOrWhiteSpace(info.SyncGuid))
                throw new ArgumentNullException("SyncGuid");

            if (info.Drivers == null || info.Drivers.Count == 0)
                throw new ArgumentNullException("Drivers");

            foreach (var driver in info.Drivers)
                Validate(driver);
        }

        public static void Validate(this Driver step)
        {
            if (string.IsNullOrWhiteSpace(step.Type))
                throw new ArgumentNullException("Type");

            if (string.IsNullOrWhiteSpace(step.ProgId))
                throw new ArgumentNullException("ProgId");

            if (string.IsNullOrWhiteSpace(step.Action))
                throw new ArgumentNullException("Action");

            if (string.IsNullOrWhiteSpace(step.Description))
                throw new ArgumentNullException("Description");
        }

        /// <summary>
        /// The stored integer is cast without a range check, so an unknown value becomes an
        /// undefined enum value.
        /// </summary>
        public static ResultStatus GetStatus(this ResultInfo info)
        {
            return (ResultStatus)info.Status;
        }

        public static ResultSeverity GetSeverity(this ResultInfo info)
        {
            return (ResultSeverity)info.Severity;
        }
    }
}
