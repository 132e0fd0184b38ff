/*
 * Wraps a late-bound COM object identified by a ProgId and forwards version, export and import
 * calls to it. The object is created on first use through the Instance property, so constructing
 * the wrapper does no COM work. Each forwarded call returns the object's boolean result and
 * rewraps any failure in an ApplicationException that keeps the original as its inner exception.
 * Dispose releases the COM reference and clears the field, after which the next call would create
 * a fresh object.
 */
using Sage.Sync.Meldevik.DataTypes;
using Sage.Sync.Meldevik.Xml;
using System;

namespace Sage.Sync.Meldevik.Helpers
{
    internal class COMInvokeSync : IDisposable
    {
        #region Private properties

        /// <summary>
        /// Null until Instance first runs, and null again after Dispose(true); held as dynamic so
        /// member calls are bound at run time.
        /// </summary>
        private dynamic m_comObject;

        public string ProgId { get; private set; }

        #endregion Private properties

        #region Constructor/Destructor

        public COMInvokeSync(string progId)
        {
            ProgId = progId;
        }

        ~COMInvokeSync()
        {
            Dispose(false);
        }

        #endregion Constructor/Destructor

        #region IDisposable Members

        /// <summary>
        /// Cleanup runs only when disposing is true; with false, as from the finalizer, nothing is
        /// done.
        /// </summary>
        protected void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (m_comObject != null)
                {
                    // ReleaseComObject applies only to runtime-callable wrappers, so a non-COM
                    // value is simply dropped.
                    if (System.Runtime.InteropServices.Marshal.IsComObject(m_comObject))
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_comObject);
                    m_comObject = null;
                }
            }
        }

        public void Dispose()
        {
            Dispose(true);
        }

        #endregion IDisposable Members

        #region Private Members

        private dynamic Instance
        {
            get
            {
                // Lazy creation means the first forwarded call pays the CreateObject cost, and a
                // creation failure surfaces as an ApplicationException with the COM error inside.
                if (m_comObject == null)
                {
                    try
                    {
                        m_comObject = Microsoft.VisualBasic.Interaction.CreateObject(ProgId);
                    }
                    catch (Exception ex)
                    {
                        throw new ApplicationException("Failed to create client sync adapter com object.", ex);
                    }
                }
                return m_comObject;
            }
        }

        public bool GetVersion(string strType, string strUserDefined, out int version)
        {
            // These placeholders satisfy definite assignment; on success the COM call overwrites
            // version, and on failure the method throws instead of returning them.
            version = -1;
            bool bSuccess = false;
            try
            {
                bSuccess = Instance.GetVersion(strType, strUserDefined, out version);
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Getting sync version failed.", ex);
            }

            return bSuccess;
        }

        /// <summary>
        /// The COM object exports data of strType for strCompanyId into strData, and the text is
        /// passed back unchanged.
        /// </summary>
        public bool DataOut(string strType, string strCompanyId, string strUserDefined, out string strData)
        {
            strData = string.Empty;
            bool bSuccess = false;
            try
            {
                bSuccess = Instance.DataOut(strType, strCompanyId, strUserDefined, out strData);
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Calling DataOut failed.", ex);
            }
            return bSuccess;
        }

        /// <summary>
        /// Passes strData to the COM object for import and returns its success flag as is.
        /// </summary>
        public bool DataIn(string strType, string strCompanyId, string strUserDefined, string strData)
        {
            bool bSuccess = false;
            try
            {
                bSuccess = Instance.DataIn(strType, strCompanyId, strUserDefined, strData);
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Calling DataIn failed.", ex);
            }

            return bSuccess;
        }

        #endregion Private Members
    }
}
