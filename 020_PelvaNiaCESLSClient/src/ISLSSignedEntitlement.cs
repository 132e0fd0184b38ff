/*
 * Exposes an entitlement as raw, decoded and parsed Entitlement forms, with loaders taking an
 * optional hardware signature and properties, a signed XML string or a file, and a SaveToFile
 * method.
 */
using PelvaNia.CE.SLS.Client.Models;
using System.Collections.Generic;

namespace PelvaNia.CE.SLS.Client
{
    public interface ISLSSignedEntitlement
    {
        string RawCache { get; }

        string DecodedCache { get; }

        Entitlement ParsedCache { get; }

        void Load(string hardwareSignature = null, List<KeyValuePair<string, string>> properties = null);

        void LoadFrom(string signedXmlBlock);

        void LoadFromFile(string fileName);

        void SaveToFile(string fileName);
    }
}
