/*
 * Deletes a report from the metadata database through a CData connection. Its tenant scope, ACE
 * and ACL security, schedule and entity rows go with it, and so does its template file when no
 * other report names that file. For a report whose consolidator equals UNION_REP, sub reports that
 * no other report uses can be deleted first, by recursion. For any other report, its container,
 * with the container's expressions and security rows, can be deleted when no other report uses it.
 * Each SQL statement runs in its own ExecTransaction call, and an event is raised after each
 * container, template file and report is removed.
 */
using System;
using FENVELIN;
using System.Windows.Forms;

namespace Evdavia.NET
{
    internal class ReportDeletions
    {

        #region "Declarations"
     
        /// <summary>
        /// This field is static, so one CData is shared by every instance. DeleteReport opens a
        /// connection only when none exists, so later instances keep using the connection built
        /// from the first instance's string.
        /// </summary>
        private static CData objData; 
        /// <summary>
        /// Connection string given to the constructor; MetadataConnection uses it when creating the
        /// CData.
        /// </summary>
        private string _conn = "";

        public event ReportDeletedEventHandler ReportDeleted;
        public event ReportTemplateDeletedEventHandler ReportTemplateDeleted;
        public event ContainerDeletedEventHandler ContainerDeleted;

        /// <summary>
        /// ReportDeleted and ContainerDeleted receive an ID and a name; ReportTemplateDeleted
        /// receives the full path of the deleted file.
        /// </summary>
        public delegate void ReportDeletedEventHandler(int ID, string Name);
        public delegate void ReportTemplateDeletedEventHandler(string FileName);
        public delegate void ContainerDeletedEventHandler(int ID, string Name);

        
        #endregion
        #region "Constants"
        
        /// <summary>
        /// Compared with report.consolidator to choose between sub report handling and container
        /// handling.
        /// </summary>
        const int UNION_REP = 3;

        const string SQL_COUNT_REPORTS = "SELECT COUNT(*) FROM report WHERE id in ({0})";
        const string SQL_GET_REPORT_TYPE = "SELECT consolidator FROM report WHERE id in ({0})";
        const string SQL_GET_REPORT_NAME = "SELECT name FROM report WHERE id in ({0})";

        const string SQL_GET_SUB_REPORT_IDS = "SELECT entity_id FROM report_entity WHERE report_entity_type_id = 9 AND report_id in ({0})";
        /// <summary>
        /// Both COUNT queries exclude the report being deleted, so a result of 0 means no other
        /// report references that sub report or container.
        /// </summary>
        const string SQL_COUNT_OTHER_REPS_THAT_USE_SUB = "SELECT COUNT(entity_id) FROM report_entity WHERE report_entity_type_id = 9 AND report_id <> {0} AND entity_id = {1}";

        const string SQL_GET_REP_CONTAINER_ID = "SELECT entity_id FROM report_entity WHERE report_entity_type_id = 1 AND report_id = {0}";
        const string SQL_COUNT_OTHER_REPS_THAT_USE_CONTAINER = "SELECT COUNT(entity_id) FROM report_entity WHERE report_entity_type_id = 1 AND report_id <> {0} AND entity_id = {1}";
        const string SQL_GET_CONTAINER_NAME = "SELECT name FROM [container] WHERE id in ({0})";
        const string SQL_DELETE_SCOPE_RECORDS_FOR_REPORT = "DELETE FROM tenant_access WHERE object_id = {0} AND object_type_id = 6";
        /// <summary>
        /// The ACE deletes find their rows through a subquery on acl, so they must run before the
        /// matching ACL deletes.
        /// </summary>
        const string SQL_DELETE_ACE_RECORDS_FOR_REPORT = "DELETE FROM ace WHERE acl_id IN (SELECT acl.id FROM acl where acl.object_type_id = 6 AND acl.object_id = {0})";
        const string SQL_DELETE_ACL_RECORDS_FOR_REPORT = "DELETE FROM acl where acl.object_type_id = 6 AND acl.object_id = {0}";
        const string SQL_DELETE_SCHEDULER_RECORDS_FOR_REPORT = "DELETE FROM simple_schedule WHERE report_id = {0}";
        const string SQL_DELETE_ACE_RECORDS_FOR_CONTAINER = "DELETE FROM ace WHERE acl_id IN (SELECT acl.id FROM acl where acl.object_type_id = 3 AND acl.object_id = {0})";
        const string SQL_DELETE_ACL_RECORDS_FOR_CONTAINER = "DELETE FROM acl where acl.object_type_id = 3 AND acl.object_id = {0}";

        const string SQL_DEL_REPORTS = "DELETE FROM report WHERE id = {0};";
        const string SQL_DEL_REPORT_ENTITIES = "DELETE FROm report_entity WHERE report_id = {0};";
        const string SQL_DEL_CONTAINER = "DELETE FROM [container] WHERE id = {0};";
        const string SQL_DEL_CONTAINER_EXPRESSIONS = "DELETE FROM expression WHERE container_id = {0};";

        /// <summary>
        /// UCASE on both sides makes the template name comparison case-insensitive.
        /// </summary>
        const string SQL_COUNT_REPORTS_USING_TEMPLATE = "SELECT COUNT(*) FROM report WHERE ID <> {0} AND UCASE(output_template) = UCASE('{1}');";
        const string SQL_GET_REP_TEMPLATE_NAME = "SELECT output_template FROm report WHERE id = {0}";
        #endregion "Constants"
        public ReportDeletions(string ConnectionString)
        {
            _conn = ConnectionString;
        }

        /// <summary>
        /// Creates a new CData on every call and also stores it in the static field.
        /// </summary>
        private CData MetadataConnection()
        {
            objData = new CData(_conn);
            return objData;
        }

        /// <summary>
        /// Makes sure a connection exists, then runs the recursive delete; an ID with no report row
        /// changes nothing and raises no event.
        /// </summary>
        public void DeleteReport(int ID, bool DeleteContainer, bool DeleteSubReports)
        {

            if (objData == null)
            {
                objData = MetadataConnection();
            }
            msubDeleteReport(ID, DeleteContainer, DeleteSubReports);
        }

        private void msubDeleteReport(int ID, bool DeleteContainer, bool DeleteSubReports)
        {
            //if this report exists then lets delete it
            //check the definition of this report. is it a union report?

            if ((int)GetScalarValue(string.Format(SQL_COUNT_REPORTS, ID.ToString()), 0) > 0)
            {

                //if its not a union report then we delete the container immediately too
                if ((int)GetScalarValue(string.Format(SQL_GET_REPORT_TYPE, ID.ToString()), 0) == UNION_REP)
                {

                    //yes its a union report. does it contain sub reports?
                    //are any of these in use elsewhere? If not prepare to delete them
                    if (DeleteSubReports == true)
                    {


                        // The first column of each row is taken as a sub report ID. Example: union
                        // report 42 lists sub reports 7 and 8. Report 50 also lists 8, so its
                        // count is 1 and it is kept, while 7 counts 0 and is deleted, with the
                        // same flags, before 42's own rows.
                        foreach (object[] p in objData.GetDataArrayList(string.Format(SQL_GET_SUB_REPORT_IDS, ID.ToString())))
                        {
                            int intSubID = (int)p[0];
                            //count how many UNION reports currently use this sub report
                            //if its only this one then delete. if its 2 then skip
                            if ((int)GetScalarValue(string.Format(SQL_COUNT_OTHER_REPS_THAT_USE_SUB, ID.ToString(), intSubID), 0) == 0)
                            {
                                // The sub report goes through this same method, so a sub report
                                // that is itself a union report has its own unused sub reports
                                // removed as well.
                                this.msubDeleteReport(intSubID, DeleteContainer, DeleteSubReports: DeleteSubReports);
                                
                            }
                        }
                    }

                }
                else
                {
                    //no, its not a custom report. is its container in use elsewhere? (another report using the same container)
                    if (DeleteContainer == true)
                    {
                        //if it is then skip the delete...otherwise delete the container as well.
                        int intCtnrID = (int)GetScalarValue(string.Format(SQL_GET_REP_CONTAINER_ID, ID.ToString()), 0);

                        // The container is removed only when this count is 0, meaning no other
                        // report references that container ID.
                        if ((int)GetScalarValue(string.Format(SQL_COUNT_OTHER_REPS_THAT_USE_CONTAINER, ID.ToString(), intCtnrID), 0) == 0)
                        {
                            // The container name is read before its rows are deleted so that
                            // ContainerDeleted can report it.
                            string strCtnrName = (string)GetScalarValue(string.Format(SQL_GET_CONTAINER_NAME, intCtnrID.ToString()), "");
                            // Security rows are removed before the container row; inside
                            // DoContainerDelete, the expressions are removed before the container
                            // row.
                            this.DoContainerSecurityRecordDelete(intCtnrID);
                            this.DoContainerDelete(intCtnrID);

                            if (this.ContainerDeleted != null)
                            {
                                // The event receives the report ID, not the container ID, together
                                // with the container name.
                                ContainerDeleted(ID, strCtnrName);
                            }
                            
                            
                        }
                    }
                }

                // The name is read first because the report row no longer exists after
                // DoReportDelete.
                string strName = (string)GetScalarValue(string.Format(SQL_GET_REPORT_NAME, ID), "");
                this.DoReportScopeRecordDelete(ID);
                this.DoReportSecurityRecordDelete(ID);
                this.DoReportScheduleRecordsDelete(ID);
                // Must run before DoReportDelete, since it reads output_template from the report
                // row.
                this.DoReportTemplateDelete(ID);
                this.DoReportDelete(ID);

                if (this.ReportDeleted != null)
                {
                    ReportDeleted(ID, strName);
                }
            }
        }

        
        
        private void DoReportDelete(int ID)
        {
            // Entity rows are deleted before the report row. The sub report and container lookups
            // above read them, so they are kept until this point.
            objData.ExecTransaction( string.Format(SQL_DEL_REPORT_ENTITIES, ID));
            objData.ExecTransaction(string.Format(SQL_DEL_REPORTS, ID));
            
        }
        private void DoReportTemplateDelete(int ID)
        {
            // A DBNull output_template comes back as "", and nothing is deleted.
            string strFileName = (string)GetScalarValue(string.Format(SQL_GET_REP_TEMPLATE_NAME, ID), "");

            if (strFileName != "")
            {
                string strFilePath = InternalConnectivity.RepositoryLocation.GetTemplatesFolderLocation();
                // The file name is appended directly to the templates folder location returned by
                // RepositoryLocation.
                strFilePath += strFileName;
                if (System.IO.File.Exists(strFilePath) == true)
                {
                   // Single quotes in the name are doubled so it fits inside the quoted SQL
                   // literal; the file is deleted only when no other report uses the same name.
                   if ((int)GetScalarValue(string.Format(SQL_COUNT_REPORTS_USING_TEMPLATE, ID, strFileName.Replace("'", "''")), 0) == 0) 
                    {
                        System.IO.File.Delete(strFilePath);

                        if (this.ReportTemplateDeleted != null)
                        {
                            ReportTemplateDeleted(strFilePath);
                            
                        }
                       
                  
                    }
                }
            }
        }

        private void DoContainerDelete(int ID)
        {
            objData.ExecTransaction(string.Format(SQL_DEL_CONTAINER_EXPRESSIONS, ID));
            objData.ExecTransaction(string.Format(SQL_DEL_CONTAINER, ID));
        }


        private void DoReportSecurityRecordDelete(int ID)
        {
            objData.ExecTransaction(string.Format(SQL_DELETE_ACE_RECORDS_FOR_REPORT, ID));
            objData.ExecTransaction(string.Format(SQL_DELETE_ACL_RECORDS_FOR_REPORT, ID));

        }

        private void DoContainerSecurityRecordDelete(int ID)
        {
            objData.ExecTransaction(string.Format(SQL_DELETE_ACE_RECORDS_FOR_CONTAINER, ID));
            objData.ExecTransaction(string.Format(SQL_DELETE_ACL_RECORDS_FOR_CONTAINER, ID));
        }

        private void DoReportScopeRecordDelete(int ID)
        {
            //delete tenants for reportType & ID
            objData.ExecTransaction(string.Format(SQL_DELETE_SCOPE_RECORDS_FOR_REPORT, ID));
        }

        

        private void DoReportScheduleRecordsDelete(int ID)
        {

            // The delete is skipped when the database has no simple_schedule table.
            if (objData.TableExists("simple_schedule"))
            {
                objData.ExecTransaction(string.Format(SQL_DELETE_SCHEDULER_RECORDS_FOR_REPORT, ID));
            }
        }


        /// <summary>
        /// Maps a DBNull result to NullifValue. Callers pass 0 where they cast the result to int
        /// and "" where they cast it to string, so the fallback matches the cast.
        /// </summary>
        private object GetScalarValue(string SQL, object NullifValue)
        {
            object ret = objData.ExecuteScalar(SQL);
            ret = (ret is DBNull ? NullifValue : ret);
            return ret;
        }

  
    }


}
