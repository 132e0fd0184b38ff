// Stands in for the report engine's report definition controllers: report objects, sections and
// areas of a design are added, changed and removed through these.
using System;
using System.Linq;
using CrystalDecisions.ReportAppServer.ReportDefModel;

namespace CrystalDecisions.ReportAppServer.Controllers
{
    public class ISCRReportDefController2
    {
        internal readonly ReportDesign _design;
        public ISCRReportDefController2(ReportDesign design) { _design = design; }
        public ReportDefinition ReportDefinition { get { return _design.ReportDefinition; } }
        public ReportObjectController ReportObjectController { get { return new ReportObjectController(_design); } }
        public ReportSectionController ReportSectionController { get { return new ReportSectionController(_design); } }
        public ReportAreaController ReportAreaController { get { return new ReportAreaController(_design); } }
    }

    public class ReportDefController : ISCRReportDefController2
    {
        public ReportDefController(ReportDesign design) : base(design) { }
    }

    public class ReportObjectController
    {
        private readonly ReportDesign _design;
        public ReportObjectController(ReportDesign design) { _design = design; }

        private Section SectionOf(ISCRReportObject o)
        {
            foreach (ISCRArea area in _design.ReportDefinition.AllAreas())
                foreach (Section s in area.Sections)
                    if (s.ReportObjects.Contains(o)) return s;
            return _design.ReportDefinition.FindSectionByName(o.SectionName);
        }

        /// <summary>Adds the object to the section; an object without a name gets one of its kind (Field1, Text1, Line1).</summary>
        public void Add(ISCRReportObject reportObject, Section section, int index)
        {
            Section target = _design.ReportDefinition.FindSectionByName(section.Name);
            if (target == null) throw new ArgumentException("The section " + section.Name + " is not part of the report.");
            if (string.IsNullOrEmpty(reportObject.Name) || _design.ReportDefinition.FindObjectByName(reportObject.Name) != null)
            {
                string stem = reportObject.Kind == CrReportObjectKindEnum.crReportObjectKindText ? "Text"
                    : reportObject.Kind == CrReportObjectKindEnum.crReportObjectKindLine ? "Line" : "Field";
                int n = 1;
                while (_design.ReportDefinition.FindObjectByName(stem + n) != null) n++;
                reportObject.Name = stem + n;
            }
            reportObject.SectionName = target.Name;
            if (index < 0 || index > target.ReportObjects.Count) index = target.ReportObjects.Count;
            target.ReportObjects.Insert(index, reportObject);
        }

        public void Modify(ISCRReportObject current, ISCRReportObject modified)
        {
            Section section = SectionOf(current) ?? throw new ArgumentException("The object is not part of the report.");
            modified.SectionName = section.Name;
            ListEdit.Replace(section.ReportObjects, current, modified, o => o.Name);
        }

        public void Remove(ISCRReportObject reportObject)
        {
            Section section = SectionOf(reportObject);
            if (section != null && !section.ReportObjects.Remove(reportObject))
                section.ReportObjects.RemoveAll(o => string.Equals(o.Name, reportObject.Name, StringComparison.OrdinalIgnoreCase));
        }

        public ReportObjects GetAllReportObjects()
        {
            var all = new ReportObjects();
            foreach (ISCRArea area in _design.ReportDefinition.AllAreas())
                foreach (Section s in area.Sections) all.AddRange(s.ReportObjects);
            return all;
        }

        public ReportObjects GetReportObjectsByKind(CrReportObjectKindEnum kind)
        {
            var objects = new ReportObjects();
            objects.AddRange(GetAllReportObjects().Where(o => o.Kind == kind));
            return objects;
        }
    }

    public class ReportSectionController
    {
        private readonly ReportDesign _design;
        public ReportSectionController(ReportDesign design) { _design = design; }

        private ISCRArea AreaOf(Section section)
        {
            return _design.ReportDefinition.AllAreas().FirstOrDefault(a => a.Sections.Any(s => string.Equals(s.Name, section.Name, StringComparison.OrdinalIgnoreCase)));
        }

        public void Add(Section section, ISCRArea area, int index)
        {
            ISCRArea target = _design.ReportDefinition.AllAreas().FirstOrDefault(a => a.Name == area.Name) ?? throw new ArgumentException("The area " + area.Name + " is not part of the report.");
            if (_design.ReportDefinition.FindSectionByName(section.Name) != null) throw new ArgumentException("A section named " + section.Name + " already exists.");
            if (index < 0 || index > target.Sections.Count) index = target.Sections.Count;
            target.Sections.Insert(index, section);
        }

        public void Remove(Section section)
        {
            ISCRArea area = AreaOf(section) ?? throw new ArgumentException("The section is not part of the report.");
            if (area.Sections.Count == 1) throw new InvalidOperationException("The last section of an area can't be removed.");
            area.Sections.RemoveAll(s => string.Equals(s.Name, section.Name, StringComparison.OrdinalIgnoreCase));
        }

        public void SetProperty(Section section, CrReportSectionPropertyEnum property, object value)
        {
            Section live = _design.ReportDefinition.FindSectionByName(section.Name) ?? throw new ArgumentException("The section is not part of the report.");
            switch (property)
            {
                case CrReportSectionPropertyEnum.crReportSectionPropertyName:
                    live.Name = (string)value;
                    foreach (ISCRReportObject o in live.ReportObjects) o.SectionName = live.Name;
                    break;
                case CrReportSectionPropertyEnum.crReportSectionPropertyHeight: live.Height = Convert.ToInt32(value); break;
                default: live.Format = (SectionFormat)value; break;
            }
        }
    }

    public class ReportAreaController
    {
        private readonly ReportDesign _design;
        public ReportAreaController(ReportDesign design) { _design = design; }

        public void SetProperty(ISCRArea area, CrReportAreaPropertyEnum property, object value)
        {
            ISCRArea live = _design.ReportDefinition.AllAreas().FirstOrDefault(a => a.Name == area.Name) ?? throw new ArgumentException("The area is not part of the report.");
            if (property == CrReportAreaPropertyEnum.crReportAreaPropertyName) live.Name = (string)value;
            else live.Format = (AreaFormat)value;
        }
    }
}
