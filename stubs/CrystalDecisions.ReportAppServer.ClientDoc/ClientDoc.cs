// Stands in for the report engine's client document: one open report design (main report and
// subreports) and the controllers that read and change it.
using System;
using System.Linq;
using CrystalDecisions.ReportAppServer.CommonObjectModel;
using CrystalDecisions.ReportAppServer.Controllers;
using CrystalDecisions.ReportAppServer.DataDefModel;
using CrystalDecisions.ReportAppServer.ReportDefModel;

namespace CrystalDecisions.ReportAppServer.ClientDoc
{
    public class SubreportClientDocument
    {
        protected ReportDesign _design;
        public SubreportClientDocument(ReportDesign design) { _design = design; }

        public ReportDesign Design { get { return _design; } }
        public string DisplayName { get { return _design.Name; } }
        public ReportDefinition ReportDefinition { get { return _design.ReportDefinition; } }
        public DataDefController DataDefController { get { return new DataDefController(_design); } }
        public ReportDefController ReportDefController { get { return new ReportDefController(_design); } }
        public DatabaseController DatabaseController { get { return new DatabaseController(_design); } }
        public RowsetController RowsetController { get { return new RowsetController(_design); } }
        public PrintOutputController PrintOutputController { get { return new PrintOutputController(_design); } }
    }

    /// <summary>The open report; its design is replaced when a file is opened or closed.</summary>
    public class ISCDReportClientDocument : SubreportClientDocument
    {
        public ISCDReportClientDocument(ReportDesign design) : base(design) { }

        public new ReportDesign Design { get { return _design; } set { _design = value; } }
        public object ReportSource { get { return this; } }
        public SubreportController SubreportController { get { return new SubreportController(_design); } }

        /// <summary>
        /// Reads each table's fields again from its database. Report objects and sorts that name a
        /// field the database no longer has are dropped, as are the rows read so far.
        /// </summary>
        public void VerifyDatabase()
        {
            Verify(_design);
            foreach (ReportDesign sub in _design.Subreports) Verify(sub);
        }

        private static void Verify(ReportDesign design)
        {
            foreach (ISCRTable table in design.Database.Tables)
            {
                table.DataFields = DatabaseController.ReadFields(table);
            }
            var finder = new DataDefController(design);
            Func<string, bool> dead = source => source != null && source.StartsWith("{") && !source.StartsWith("{@")
                && source.Contains(".") && finder.FindFieldByFormulaForm(source) == null;
            foreach (ISCRArea area in design.ReportDefinition.AllAreas())
                foreach (Section section in area.Sections)
                    section.ReportObjects.RemoveAll(o => o is ISCRFieldObject f && dead(f.DataSourceName));
            design.DataDefinition.Sorts.RemoveAll(s => s.SortField is ISCRDBField d && dead(d.FormulaForm));
            design.Rows = null;
        }
    }

    public class SubreportController
    {
        private readonly ReportDesign _design;
        public SubreportController(ReportDesign design) { _design = design; }

        public Strings GetSubreportNames()
        {
            var names = new Strings();
            names.AddRange(_design.Subreports.Select(s => s.Name));
            return names;
        }

        public SubreportClientDocument GetSubreport(string name)
        {
            ReportDesign sub = _design.Subreports.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
            if (sub == null) throw new ArgumentException("The report has no subreport " + name + ".");
            return new SubreportClientDocument(sub);
        }
    }
}
