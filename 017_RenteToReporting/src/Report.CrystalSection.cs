/*
 * Wraps one named section of a report definition and lets callers read and change its height and
 * format flags. It also adds field, special-variable, summary, text and line objects to the
 * section. As with CrystalReportObject, only the name is stored and SectionObject looks the
 * section up again on each use. Format flag setters call Load to clone the section, change the
 * clone's Format, then call SaveFormat, which sends only that Format to the section controller.
 * Name and Height are set directly through SetProperty on the current section. New field and text
 * objects get default sizes when a dimension is negative, and always get the shared default font
 * before being added.
 */
namespace RenteTo.Reporting
{
    using CrystalDecisions.ReportAppServer.ClientDoc;
    using CrystalDecisions.ReportAppServer.Controllers;
    using CrystalDecisions.ReportAppServer.DataDefModel;
    using CrystalDecisions.ReportAppServer.ReportDefModel;
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    [ComVisible(true), Guid("2620DCC9-EECF-483A-8B08-3AD172C250E1")]
    public class CrystalSection
    {
        /// <summary>
        /// Owning document; all lookups, property changes and object additions go through its
        /// controllers.
        /// </summary>
        internal ISCDReportClientDocument _reportClientDocument;
        /// <summary>
        /// Lookup key for the section. The Name setter updates it after renaming.
        /// </summary>
        internal string _sectionName;
        /// <summary>
        /// Section as it stood at the last Load; SaveFormat uses it to identify the section to
        /// change.
        /// </summary>
        internal CrystalDecisions.ReportAppServer.ReportDefModel.Section _currentSectionObject;
        /// <summary>
        /// Deep clone from the last Load; SaveFormat sends only its Format.
        /// </summary>
        internal CrystalDecisions.ReportAppServer.ReportDefModel.Section _modifiedSectionObject;

        /// <summary>
        /// Keeps the name only; the passed section object is not retained.
        /// </summary>
        internal CrystalSection(ISCDReportClientDocument reportClientDocument, CrystalDecisions.ReportAppServer.ReportDefModel.Section section)
        {
            this._reportClientDocument = reportClientDocument;
            this._sectionName = section.Name;
        }

        /// <summary>
        /// Uses CrystalArea to find the area that contains the named section, together with the
        /// section's index in it; the kind output is ignored. A negative index falls back to the
        /// area's first section, so a name that matches no section still yields section 0 of the
        /// area returned.
        /// </summary>
        internal static CrystalDecisions.ReportAppServer.ReportDefModel.Section InternalGetSection(ISCDReportClientDocument reportClientDocument, string sectionName)
        {
            CrAreaSectionKindEnum kind;
            int sectionIndex;
            Sections sections = CrystalArea.InternalGetAreaAndSectionIndex(reportClientDocument, sectionName, out kind, out sectionIndex).Sections;
            if (sectionIndex < 0)
            {
                sectionIndex = 0;
            }
            return sections[sectionIndex];
        }

        internal CrystalDecisions.ReportAppServer.ReportDefModel.Section SectionObject
        {
            get
            {
                return this._reportClientDocument.ReportDefController.ReportDefinition.FindSectionByName(this._sectionName);
            }
        }

        /// <summary>
        /// Stores the current section and its clone for the next SaveFormat, and returns the clone
        /// to be changed.
        /// </summary>
        internal CrystalDecisions.ReportAppServer.ReportDefModel.Section Load()
        {
            this._currentSectionObject = this._reportClientDocument.ReportDefController.ReportDefinition.FindSectionByName(this._sectionName);
            this._modifiedSectionObject = this._currentSectionObject.Clone(true);
            return this._modifiedSectionObject;
        }

        /// <summary>
        /// Only the clone's Format is sent. Changes to any other property of the clone are dropped,
        /// and Load must have run first.
        /// </summary>
        internal void SaveFormat()
        {
            this._reportClientDocument.ReportDefController.ReportSectionController.SetProperty(this._currentSectionObject, CrReportSectionPropertyEnum.crReportSectionPropertyFormat, this._modifiedSectionObject.Format);
        }

        public string Name
        {
            get
            {
                Report.Trace(this, new object[0]);
                return this._sectionName;
            }
            // Renames through the controller first, then updates the key, so later lookups find
            // the renamed section.
            set
            {
                Report.Trace(this, new object[] { value });
                this._reportClientDocument.ReportDefController.ReportSectionController.SetProperty(this.SectionObject, CrReportSectionPropertyEnum.crReportSectionPropertyName, value);
                this._sectionName = value;
            }
        }

        public int Height
        {
            get
            {
                Report.Trace(this, new object[0]);
                return this.SectionObject.Height;
            }
            set
            {
                Report.Trace(this, new object[] { value });
                this._reportClientDocument.ReportDefController.ReportSectionController.SetProperty(this.SectionObject, CrReportSectionPropertyEnum.crReportSectionPropertyHeight, value);
            }
        }

        /// <summary>
        /// Read-only. It reports the print options' page content width, which is the same for every
        /// section.
        /// </summary>
        public int Width
        {
            get
            {
                Report.Trace(this, new object[0]);
                return this._reportClientDocument.PrintOutputController.GetPrintOptions().PageContentWidth;
            }
        }

        /// <summary>
        /// Returns -1 for true and 0 for false, like the other flag getters.
        /// </summary>
        public int EnablePrintAtBottomOfPage
        {
            get
            {
                Report.Trace(this, new object[0]);
                if (!this.SectionObject.Format.EnablePrintAtBottomOfPage)
                {
                    return 0;
                }
                return -1;
            }
            // Any nonzero value means true.
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Format.EnablePrintAtBottomOfPage = value != 0;
                this.SaveFormat();
            }
        }

        public int EnableSuppress
        {
            get
            {
                Report.Trace(this, new object[0]);
                if (!this.SectionObject.Format.EnableSuppress)
                {
                    return 0;
                }
                return -1;
            }
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Format.EnableSuppress = value != 0;
                this.SaveFormat();
            }
        }

        public int EnableSurpressIfBlank
        {
            get
            {
                Report.Trace(this, new object[0]);
                if (!this.SectionObject.Format.EnableSuppressIfBlank)
                {
                    return 0;
                }
                return -1;
            }
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Format.EnableSuppressIfBlank = value != 0;
                this.SaveFormat();
            }
        }

        public int EnableNewPageAfter
        {
            get
            {
                Report.Trace(this, new object[0]);
                if (!this.SectionObject.Format.EnableNewPageAfter)
                {
                    return 0;
                }
                return -1;
            }
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Format.EnableNewPageAfter = value != 0;
                this.SaveFormat();
            }
        }

        /// <summary>
        /// A negative width or height keeps whatever the new object starts with. FontColor and
        /// FieldFormat are created when missing, so that SetFontDefaults can set the font. The
        /// object is not yet part of the report.
        /// </summary>
        private FieldObject NewFieldObject(int left, int top, int width, int height)
        {
            FieldObject item = new FieldObjectClass();
            item.Left = left;
            item.Top = top;
            if (width >= 0)
            {
                item.Width = width;
            }
            if (height >= 0)
            {
                item.Height = height;
            }
            if (item.FontColor == null)
            {
                item.FontColor = new FontColorClass();
            }
            if (item.FieldFormat == null)
            {
                item.FieldFormat = new FieldFormatClass();
            }
            CrystalReportObject.SetFontDefaults(item.FontColor);
            return item;
        }

        /// <summary>
        /// Same defaults as NewFieldObject, but it attaches the given paragraphs and ensures an
        /// object Format instead of a FieldFormat.
        /// </summary>
        private ISCRTextObject NewTextObject(int left, int top, int width, int height, Paragraphs paragraphs)
        {
            ISCRTextObject item = new TextObjectClass();
            item.Left = left;
            item.Top = top;
            if (width >= 0)
            {
                item.Width = width;
            }
            if (height >= 0)
            {
                item.Height = height;
            }
            item.Paragraphs = paragraphs;
            if (item.FontColor == null)
            {
                item.FontColor = new FontColorClass();
            }
            if (item.Format == null)
            {
                item.Format = new ObjectFormatClass();
            }
            CrystalReportObject.SetFontDefaults(item.FontColor);
            return item;
        }

        /// <summary>
        /// The value type and the formula form come from the wrapped database field, so the new
        /// object displays that field. It is added to this section with index -1.
        /// </summary>
        public CrystalFieldObject AddFieldObject(CrystalField databaseFieldObject, int left, int top, int width, int height)
        {
            Report.Trace(this, new object[] { databaseFieldObject, left, top });
            FieldObject reportObject = this.NewFieldObject(left, top, width, height);
            reportObject.FieldValueType = databaseFieldObject._field.Type;
            reportObject.DataSourceName = databaseFieldObject._field.FormulaForm;
            this._reportClientDocument.ReportDefController.ReportObjectController.Add(reportObject, this.SectionObject, -1);
            return new CrystalFieldObject(this._reportClientDocument, reportObject);
        }

        /// <summary>
        /// Only the data source name is set from varName; FieldValueType keeps its default.
        /// </summary>
        public CrystalFieldObject AddSpecialVarFieldObject(string varName, int left, int top, int width, int height)
        {
            Report.Trace(this, new object[] { varName, left, top });
            FieldObject reportObject = this.NewFieldObject(left, top, width, height);
            reportObject.DataSourceName = varName;
            this._reportClientDocument.ReportDefController.ReportObjectController.Add(reportObject, this.SectionObject, -1);
            return new CrystalFieldObject(this._reportClientDocument, reportObject);
        }

        /// <summary>
        /// Builds a single paragraph holding a single text element with the given text, then wraps
        /// it in a text object positioned like a field object.
        /// </summary>
        public CrystalTextObject AddTextObject(string text, int left, int top, int width, int height)
        {
            Report.Trace(this, new object[] { text, left, top });
            ISCRParagraphTextElement item = new ParagraphTextElementClass();
            item.Text = text;
            item.Kind = CrParagraphElementKindEnum.crParagraphElementKindText;
            ParagraphElements elements = new ParagraphElementsClass();
            elements.Add(item);
            Paragraph paragraph1 = new ParagraphClass();
            paragraph1.ParagraphElements = elements;
            Paragraphs paragraphs = new ParagraphsClass();
            paragraphs.Add(paragraph1);
            ISCRTextObject reportObject = this.NewTextObject(left, top, width, height, paragraphs);
            this._reportClientDocument.ReportDefController.ReportObjectController.Add(reportObject, this.SectionObject, -1);
            return new CrystalTextObject(this._reportClientDocument, reportObject);
        }

        /// <summary>
        /// For each group index i, checks the sections of group header area i and then group footer
        /// area i for this section's name. It returns the group at that index on the first match,
        /// or null when the section is not in any group area, for example a details section. Header
        /// and footer area indexes are assumed to match the group indexes.
        /// </summary>
        private Group GetGroup()
        {
            int groupCount = this._reportClientDocument.DataDefController.DataDefinition.Groups.Count;
            for (int i = 0; i < groupCount; i++)
            {
                int sectionCount = this._reportClientDocument.ReportDefController.ReportDefinition.get_GroupHeaderArea(i).Sections.Count;
                for (int j = 0; j < sectionCount; j++)
                {
                    if (this._reportClientDocument.ReportDefController.ReportDefinition.get_GroupHeaderArea(i).Sections[j].Name == this._sectionName)
                    {
                        return this._reportClientDocument.DataDefController.DataDefinition.Groups[i];
                    }
                }
                sectionCount = this._reportClientDocument.ReportDefController.ReportDefinition.get_GroupFooterArea(i).Sections.Count;
                for (int k = 0; k < sectionCount; k++)
                {
                    if (this._reportClientDocument.ReportDefController.ReportDefinition.get_GroupFooterArea(i).Sections[k].Name == this._sectionName)
                    {
                        return this._reportClientDocument.DataDefController.DataDefinition.Groups[i];
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Records the names of all field objects, then adds a summary of field using the given
        /// operation and the group from GetGroup. Any field objects that show up after the summary
        /// is added are removed, and a field object for the summary is then placed at the given
        /// position in this section.
        /// </summary>
        public CrystalFieldObject AddSummaryFieldObject(CrystalField field, int summaryOperation, int left, int top, int width, int height)
        {
            Report.Trace(this, new object[] { field, summaryOperation, left, top });
            ReportObjects reportObjectsByKind = this._reportClientDocument.ReportDefController.ReportObjectController.GetReportObjectsByKind(CrReportObjectKindEnum.crReportObjectKindField);
            // Used as a set of names; the values are never read.
            Dictionary<string, string> dictionary = new Dictionary<string, string>();
            for (int i = 0; i < reportObjectsByKind.Count; i++)
            {
                dictionary[reportObjectsByKind[i].Name] = null;
            }
            SummaryField reportField = new SummaryFieldClass();
            reportField.SummarizedField = field._field;
            reportField.Group = this.GetGroup();
            reportField.Operation = (CrSummaryOperationEnum) summaryOperation;
            // The summary is added through the data definition controller; the report field
            // objects are compared before and after this call.
            this._reportClientDocument.DataDefController.SummaryFieldController.Add(-1, reportField);
            reportObjectsByKind = this._reportClientDocument.ReportDefController.ReportObjectController.GetReportObjectsByKind(CrReportObjectKindEnum.crReportObjectKindField);
            List<string> list = new List<string>();
            for (int j = 0; j < reportObjectsByKind.Count; j++)
            {
                if (!dictionary.ContainsKey(reportObjectsByKind[j].Name))
                {
                    list.Add(reportObjectsByKind[j].Name);
                }
            }
            // Names are collected first and removed afterwards, so that no object is removed while
            // the kind list is being scanned.
            foreach (string str in list)
            {
                this._reportClientDocument.ReportDefController.ReportObjectController.Remove(this._reportClientDocument.ReportDefController.ReportDefinition.FindObjectByName(str));
            }
            FieldObject reportObject = this.NewFieldObject(left, top, width, height);
            // Type and formula form are read from the summary field after it has been added
            // through the controller.
            reportObject.FieldValueType = reportField.Type;
            reportObject.DataSourceName = reportField.FormulaForm;
            this._reportClientDocument.ReportDefController.ReportObjectController.Add(reportObject, this.SectionObject, -1);
            return new CrystalFieldObject(this._reportClientDocument, reportObject);
        }

        /// <summary>
        /// Takes corner coordinates rather than a width and height, and always uses a single line
        /// style.
        /// </summary>
        public CrystalLineObject AddLineObject(int left, int top, int right, int bottom)
        {
            Report.Trace(this, new object[] { left, top, right, bottom });
            LineObject reportObject = new LineObjectClass();
            reportObject.Left = left;
            reportObject.Top = top;
            reportObject.Right = right;
            reportObject.Bottom = bottom;
            reportObject.LineStyle = CrLineStyleEnum.crLineStyleSingle;
            // The end section is set to this section, so the line both starts and ends here.
            reportObject.EndSectionName = this.SectionObject.Name;
            this._reportClientDocument.ReportDefController.ReportObjectController.Add(reportObject, this.SectionObject, -1);
            return new CrystalLineObject(this._reportClientDocument, reportObject);
        }
    }
}
