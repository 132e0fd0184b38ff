using System;
using System.Collections.Generic;
using System.IO;
using Evdavia.NET.Integration.Interfaces;
using Microsoft.Office.Interop.Excel;
using Xunit;

namespace MeldeRen.Tests
{
    /// <summary>
    /// An integration library as a product would ship it: it answers each call of the ribbon's flow
    /// tests with its Complete event.
    /// </summary>
    public class LedgerBridge : global::Evdavia.NET.Integration.Excel.Base
    {
        public static readonly string Store = Path.Combine(Path.GetTempPath(), "bridge-" + Guid.NewGuid().ToString("N") + ".xlsx");
        public override IExcelEvents ExcelEvents { get; } = new Events();
        public override IExcelRibbonUI RibbonUI { get; } = new Ribbon();
        public override IExcelWorkbookEvents WorkbookEvents { get; } = new Workbook();

        class Ribbon : MyExcelRibbonUI { }
        class Workbook : MyExcelWorkbookEvents { }
        class Sheet : IExcelSheet
        {
            public bool FirstRowHeadings { get; set; } = true;
            public string Name { get; set; } = "oACC";
            public List<List<string>> Rows { get; set; } = new List<List<string>> { new List<string> { "Account", "Balance" }, new List<string> { "4000", "125.50" } };
        }

        class Events : MyExcelEvents
        {
            public override event ConnectCompleteEventHandler ConnectComplete;
            public override event GetDataCompleteEventHandler GetDataComplete;
            public override event GetDocumentCompleteEventHandler GetDocumentComplete;
            public override event SaveDocumentCompleteEventHandler SaveDocumentComplete;

            public override bool Connect() { ConnectComplete(true); return true; }
            public override bool GetData(out IExcelSheet sheetData) { sheetData = new Sheet(); GetDataComplete(sheetData); return true; }
            public override bool GetDocument(out string DocumentPath) { DocumentPath = Store; GetDocumentComplete(Store); return true; }
            public override bool SaveDocument(ref Microsoft.Office.Interop.Excel.Workbook workbook) { workbook.SaveCopyAs(Store); SaveDocumentComplete(); return true; }
        }
    }

    public class BridgeFlowTests : IDisposable
    {
        readonly ThisAddIn addIn = Host.AddIn;
        readonly SIRibbon ribbon = Host.Ribbon;

        public BridgeFlowTests()
        {
            Host.Dialogs.Clear();
            ribbon.LoadExcelIntegrationLibrary(typeof(LedgerBridge).Assembly.Location, typeof(LedgerBridge).FullName);
        }

        public void Dispose()
        {
            addIn.ExcelBridges.Clear();
            File.Delete(LedgerBridge.Store);
        }

        [Fact]
        public void Connect_enables_get_data_whose_sheet_is_loaded_hidden_into_the_workbook()
        {
            var wb = addIn.Application.Workbooks.Add();
            ribbon.btnGetData.Enabled = false; // as developer mode loads it
            ribbon.btnConnectTest.PerformClick();
            Assert.True(ribbon.btnGetData.Enabled);

            ribbon.btnGetData.PerformClick();
            var ws = (Worksheet)wb.ActiveSheet;
            Assert.Equal(XlSheetVisibility.xlSheetHidden, ws.Visible);
            Assert.Equal("Account", ws.Cells[1, 1].Value);
            Assert.Equal("125.50", ws.Cells[2, 2].Value);
            Assert.Empty(Host.Dialogs);
        }

        [Fact]
        public void Saved_document_is_marked_saved_and_get_document_opens_it()
        {
            var wb = addIn.Application.Workbooks.Add();
            ((Worksheet)wb.ActiveSheet).Cells[1, 1].Value = "kept";
            ribbon.btnSaveDocumentTest.PerformClick();
            Assert.True(wb.Saved);

            ribbon.btnGetDocumentTest.PerformClick();
            Assert.Equal(LedgerBridge.Store, addIn.Application.ActiveWorkbook.FullName);
            Assert.Equal("kept", ((Worksheet)addIn.Application.ActiveSheet).Cells[1, 1].Value);
            Assert.Empty(Host.Dialogs);
        }
    }
}
