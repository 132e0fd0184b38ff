/*
 * Open takes a source ID and version, customer and serial number, plus optional key/value info and
 * locale; Close ends the session, and read-only properties expose id, customer, serial number and
 * nullable server time.
 */
using System;
using System.Collections.Generic;

namespace PelvaNia.CE.SLS.Client
{
    public interface ISLSSession
    {
        string CustomerId { get; }
        string SerialNumber { get; }
        string Id { get; }
        DateTime? ServerDateTime { get; }

        void Open(string sourceID, int sourceVersion, string customerId, string serialNumber, List<KeyValuePair<string, string>> additionalInfo = null, string locale = null);

        void Close();
    }
}
