/*
 * Describes one report parameter: its value, default, data type and operator, plus an optional
 * lookup query. Report creates these objects and calls SetLookupInfo before returning them.
 * GetLookupData later runs the stored SQL against the stored connection string. The navigation
 * properties go through the owning Report to reach its folder, repository and application.
 */
using Evdavia.NET.Interfaces;
using System.Collections;
using System;
using FENVELIN;
using System.Runtime.Remoting.Contexts;
namespace Evdavia.NET
{
    public class Parameter : EvdaviaObject, IParameter
    {
        #region "Public Properties"
        public object Value { get; set; }
        public object DefaultValue { get; set; }
        public Int64 DataType { get; set; }
        public string DataTypeDescription { get; set; }
        public bool HasLookup { get; set; }
        public bool IsDateLookup { get; set; }
        public int OperatorID { get; set; }
        public string OperatorDesc { get; set; }

        #endregion
        #region "Public Methods and Properties"

        /// <summary>
        /// Runs the lookup SQL again on each call and turns the ArrayList from CData into an array.
        /// SetLookupInfo must be called first, because both lookup fields start out null.
        /// </summary>
        public object[] GetLookupData()
        {
            ArrayList oVals = new ArrayList();
            CData oData = new CData(_lookupConnectionString);
            oVals = oData.GetDataArrayList(_lookupSQLStatement);
            return oVals.ToArray();
        }
        #endregion

        #region "Internal Methods and Properties"

        private string _lookupConnectionString;
        private string _lookupSQLStatement;
        internal void SetLookupInfo(string lookupConnectionString, string lookupSQLStatement)
        {
            _lookupConnectionString = lookupConnectionString;
            _lookupSQLStatement = lookupSQLStatement;
        }
        #endregion

        #region "IParameter Implementation"
        public IReport Report
        {
            get
            {
                // Only a Report parent counts. A parameter attached to any other object has no
                // owning report, so Folder, Repository and Application below also return null for
                // it.
                if (Parent != null)
                {
                    if (Parent is Report)
                    {
                        return (IReport)Parent;
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    return null;
                }
            }
        }
        public IFolder Folder
        {
            get
            {
                IFolder result = null;
                // The check needs the concrete Folder class, not just IFolder, so any other
                // implementation of the interface gives null. Repository and Application below
                // follow the same rule with their own classes.
                if (Report != null && Report.Folder != null && Report.Folder is Folder)
                {
                    result = Report.Folder;
                }
                return result;
            }
        }
        public IRepository Repository
        {
            get
            {
                IRepository result = null;
                if (Report != null && Report.Repository != null && Report.Repository is Repository)
                {
                    result = Report.Repository;
                }
                return result;
            }
        }
        public IApplication Application
        {
            get
            {
                IApplication result = null;
                if (Report != null && Report.Application != null && Report.Application is Application)
                {
                    result = Report.Application;
                }
                return result;
            }
        }
        #endregion
    }
}
