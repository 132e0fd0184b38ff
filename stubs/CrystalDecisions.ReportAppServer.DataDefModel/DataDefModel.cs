// Stands in for the report engine's data definition model: tables with their connection and
// fields, formulas, groups, sorts and summaries of a report design.
using System;
using System.Collections.Generic;
using CrystalDecisions.ReportAppServer.CommonObjectModel;

namespace CrystalDecisions.ReportAppServer.DataDefModel
{
    public enum CrFieldValueTypeEnum
    {
        crFieldValueTypeUnknownField = 0, crFieldValueTypeNumberField = 7, crFieldValueTypeBooleanField = 9,
        crFieldValueTypeDateField = 10, crFieldValueTypeDateTimeField = 15, crFieldValueTypeStringField = 11
    }

    public enum CrFieldDisplayNameTypeEnum { crFieldDisplayNameName = 0, crFieldDisplayNameFormula = 1 }

    public enum CrFormulaSyntaxEnum { crFormulaSyntaxCrystal = 0, crFormulaSyntaxBasic = 1 }

    public enum CrSortDirectionEnum { crSortDirectionAscendingOrder = 0, crSortDirectionDescendingOrder = 1 }

    public enum CrConnectionInfoKindEnum { crConnectionInfoKindCRQE = 5 }

    public enum CrSummaryOperationEnum
    {
        crSummaryOperationSum = 0, crSummaryOperationAverage = 1, crSummaryOperationMaximum = 6,
        crSummaryOperationMinimum = 7, crSummaryOperationCount = 8
    }

    [Serializable]
    public class ISCRField
    {
        public string Name { get; set; }
        public CrFieldValueTypeEnum Type { get; set; }
        public int Length { get; set; }
        public virtual string FormulaForm { get { return Name; } }
        public ISCRField Clone(bool deep) { return DesignCopy.Of(this); }
    }

    [Serializable]
    public class ISCRDBField : ISCRField
    {
        public string TableAlias { get; set; }
        public override string FormulaForm { get { return "{" + TableAlias + "." + Name + "}"; } }
    }

    [Serializable]
    public class DBField : ISCRDBField { }

    [Serializable]
    public class ISCRFormulaField : ISCRField
    {
        public string Text { get; set; }
        public CrFormulaSyntaxEnum Syntax { get; set; }
        public override string FormulaForm { get { return "{@" + Name + "}"; } }
    }

    [Serializable]
    public class FormulaField : ISCRFormulaField { }

    [Serializable]
    public class FormulaFieldClass : FormulaField { }

    [Serializable]
    public class SummaryField : ISCRField
    {
        public ISCRField SummarizedField { get; set; }
        public Group Group { get; set; }
        public CrSummaryOperationEnum Operation { get; set; }
        public override string FormulaForm
        {
            get
            {
                string op = Operation.ToString().Substring("crSummaryOperation".Length);
                return Group == null ? op + " (" + SummarizedField.FormulaForm + ")"
                    : op + " (" + SummarizedField.FormulaForm + ", " + Group.ConditionField.FormulaForm + ")";
            }
        }
    }

    [Serializable]
    public class SummaryFieldClass : SummaryField { }

    /// <summary>Fields found by name or by their formula form, without case.</summary>
    [Serializable]
    public class Fields : List<ISCRField>
    {
        public ISCRField FindField(string name, CrFieldDisplayNameTypeEnum displayNameType, CeLocale locale = CeLocale.ceLocaleUserDefault)
        {
            return Find(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase)
                || string.Equals(f.FormulaForm, name, StringComparison.OrdinalIgnoreCase));
        }
    }

    [Serializable]
    public class ConnectionInfo
    {
        public PropertyBag Attributes { get; set; }
        public CrConnectionInfoKindEnum Kind { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
    }

    [Serializable]
    public class ConnectionInfoClass : ConnectionInfo { }

    public class ConnectionInfos : List<ConnectionInfo> { }

    [Serializable]
    public class ISCRTable
    {
        public string Name { get; set; }
        public string Alias { get; set; }
        public string QualifiedName { get; set; }
        public ConnectionInfo ConnectionInfo { get; set; }
        public Fields DataFields { get; set; } = new Fields();
    }

    [Serializable]
    public class Table : ISCRTable { }

    [Serializable]
    public class TableClass : Table { }

    [Serializable]
    public class Tables : List<ISCRTable>
    {
        public int FindByAlias(string alias)
        {
            return FindIndex(t => string.Equals(t.Alias, alias, StringComparison.OrdinalIgnoreCase));
        }

        public ISCRTable FindTableByAlias(string alias)
        {
            int i = FindByAlias(alias);
            return i < 0 ? null : this[i];
        }
    }

    [Serializable]
    public class Database
    {
        public Tables Tables { get; set; } = new Tables();
    }

    [Serializable]
    public class Group
    {
        public ISCRField ConditionField { get; set; }
        public Group Clone(bool deep) { return DesignCopy.Of(this); }
    }

    [Serializable]
    public class GroupClass : Group { }

    [Serializable]
    public class ISCRGroups : List<Group> { }

    [Serializable]
    public class Groups : ISCRGroups { }

    [Serializable]
    public class ISCRSort
    {
        public ISCRField SortField { get; set; }
        public CrSortDirectionEnum Direction { get; set; }
        public ISCRSort Clone(bool deep) { return DesignCopy.Of(this); }
    }

    [Serializable]
    public class Sort : ISCRSort { }

    [Serializable]
    public class SortClass : Sort { }

    [Serializable]
    public class Sorts : List<ISCRSort> { }

    /// <summary>What the data of a report is: its formulas, parameters, groups, sorts, summaries and selections.</summary>
    [Serializable]
    public class DataDefinition
    {
        public Fields FormulaFields { get; set; } = new Fields();
        public Fields ParameterFields { get; set; } = new Fields();
        public Fields SummaryFields { get; set; } = new Fields();
        public Groups Groups { get; set; } = new Groups();
        public Sorts Sorts { get; set; } = new Sorts();
        public string RecordSelectionFormula { get; set; } = "";
        public string GroupSelectionFormula { get; set; } = "";
        public string SavedDataSelectionFormula { get; set; } = "";
    }
}
