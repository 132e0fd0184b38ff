/*
 * Gives a folder its place in the object tree and its report lists. Repository and Application are
 * found by walking up Parent. Each collection property calls ObjectDataInterface.GetReportObjects
 * with this folder and a fixed set of flags, so every access queries again and nothing is cached.
 */
using Evdavia.NET.Interfaces;
using Evdavia.NET.InternalObjects;
namespace Evdavia.NET
{
    public class Folder : EvdaviaObject, IFolder
    {
        public IRepository Repository
        {
            get
            {
                if (Parent != null)
                {
                    // The cast expects a folder's parent to be a repository; any other non-null
                    // parent type throws InvalidCastException instead of returning null.
                    return (IRepository)Parent;
                }
                else
                {
                    return null;
                }
            }
        }
        public IApplication Application
        {
            get
            {
                if (Repository != null)
                {
                    return Repository.Application;
                }
                else
                {
                    return null;
                }
            }
        }

        #region "Replacement Collections"
        public ReportCollection Reports
        {
            get
            {
                // Parent must be set and its own parent must be an Application, or this line
                // throws before any query runs; the five properties below have the same
                // precondition.
                Application oApplication = (Application)Parent.Parent;
                // The six collections differ only in the first four flags. The first is true for
                // the Published variants, the second for the cube ones and the third for the ETL
                // ones. The fourth is true only for PublishedReports, CubeReports and
                // PublishedCubeReports.
                return ObjectDataInterface.GetReportObjects(this, false, false, false, false, "", "");
            }
        }
        public ReportCollection PublishedReports
        {
            get
            {
                Application oApplication = (Application)Parent.Parent;
                return ObjectDataInterface.GetReportObjects(this, true, false, false, true, "", "");
            }
        }
        public ReportCollection CubeReports
        {
            get
            {
                Application oApplication = (Application)Parent.Parent;
                return ObjectDataInterface.GetReportObjects(this, false, true, false, true, "", "");
            }
        }
        public ReportCollection PublishedCubeReports
        {
            get
            {
                Application oApplication = (Application)Parent.Parent;
                return ObjectDataInterface.GetReportObjects(this, true, true, false, true, "", "");
            }
        }
        public ReportCollection ETLs
        {
            get
            {
                Application oApplication = (Application)Parent.Parent;
                return ObjectDataInterface.GetReportObjects(this, false, false, true, false, "", "");
            }
        }
        public ReportCollection PublishedETLs
        {
            get
            {
                Application oApplication = (Application)Parent.Parent;
                return ObjectDataInterface.GetReportObjects(this, true, false, true, false, "", "");
            }
        }
        #endregion

    }
}
