' Provides file-level operations on spreadsheet packages through the Open XML SDK: opening a
' Workbook, picking an extension from a template's document type, copying a template into a new
' workbook, and converting a file's document type with a matching rename. Each method opens a
' SpreadsheetDocument, reads or changes its type, and closes it before touching the file on disk.
' The class derives from MarshalByRefObject so an instance created in another application domain
' is called through a proxy.
Imports DocumentFormat.OpenXml.Packaging
Imports System.IO
Imports System.Security.Permissions
Imports System.Security

<Serializable>
Public Class ExcelOpenXML
    Inherits MarshalByRefObject
    Public Function OpenWorkbook(fileName As String) As Workbook
        Dim wb As New Workbook(fileName)
        Return wb
    End Function

    Public Function GetWorkbookExtensionFromTemplate(templateFileName As String) As String
        Dim oneDoc As SpreadsheetDocument
        Dim wExt As String

        ' Opened read-only. Only a macro-enabled template gives "xlsm"; every other type gives
        ' "xlsx", returned without a leading dot.
        oneDoc = SpreadsheetDocument.Open(templateFileName, False)
        With oneDoc
            Select Case .DocumentType
                Case DocumentFormat.OpenXml.SpreadsheetDocumentType.MacroEnabledTemplate
                    wExt = "xlsm"
                Case Else
                    wExt = "xlsx"
            End Select
            .Close()
        End With
        Return wExt
    End Function

    Public Function MakeWorkbookFromTemplate(templateFileName As String, workbookFileNameMinusExtension As String) As String
        Dim oneDoc As SpreadsheetDocument
        Dim tplType As DocumentFormat.OpenXml.SpreadsheetDocumentType
        Dim wbType As DocumentFormat.OpenXml.SpreadsheetDocumentType
        Dim wbExt As String = ""

        ' The template is closed before File.Copy so its handle is released.
        oneDoc = SpreadsheetDocument.Open(templateFileName, False)
        With oneDoc
            tplType = .DocumentType
            .Close()
        End With

        Select Case tplType
            Case DocumentFormat.OpenXml.SpreadsheetDocumentType.MacroEnabledTemplate
                wbType = DocumentFormat.OpenXml.SpreadsheetDocumentType.MacroEnabledWorkbook
                wbExt = ".xlsm"
            Case Else
                wbType = DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook
                wbExt = ".xlsx"
        End Select

        ' For example, "out\report" plus a macro-enabled template gives "out\report.xlsm".
        Dim wbFileName = workbookFileNameMinusExtension & wbExt
        ' This File.Copy overload does not overwrite, so an existing target file throws.
        File.Copy(templateFileName, wbFileName)
        ' Clears attributes copied from the template, such as read-only, so the copy can be opened
        ' for writing.
        File.SetAttributes(wbFileName, FileAttributes.Normal)
        Dim wbDoc = SpreadsheetDocument.Open(wbFileName, True)
        wbDoc.ChangeDocumentType(wbType)
        wbDoc.Close()
        Return wbFileName
    End Function

    Public Sub CheckStorageLimit()
        Dim fstr As IsolatedStorageFilePermission = New IsolatedStorageFilePermission(PermissionState.None)
        With fstr
            .UserQuota = (.UserQuota * 20)
            .Demand()
        End With
    End Sub

    Public Function ChangeWorkbookType(workbookFileName As String, workbookType As DocumentFormat.OpenXml.SpreadsheetDocumentType) As String
        Dim outputFileName As String = ""
        Dim lstPosDot As Integer
        ' For example, "C:\a\book.xlsm" converted to Template becomes "C:\a\book.xltx". A name
        ' with no dot gives position 0, and Mid then throws.
        lstPosDot = InStrRev(workbookFileName, ".")
        outputFileName = Mid(workbookFileName, 1, lstPosDot - 1)
        Dim oneDoc = SpreadsheetDocument.Open(workbookFileName, True)
        oneDoc.ChangeDocumentType(workbookType)
        oneDoc.Close()
        Select Case workbookType
            Case DocumentFormat.OpenXml.SpreadsheetDocumentType.Template
                outputFileName = outputFileName & ".xltx"
            Case DocumentFormat.OpenXml.SpreadsheetDocumentType.MacroEnabledTemplate
                outputFileName = outputFileName & ".xltm"
            Case DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook
                outputFileName = outputFileName & ".xlsx"
            Case DocumentFormat.OpenXml.SpreadsheetDocumentType.MacroEnabledWorkbook
                outputFileName = outputFileName & ".xlsm"
        End Select
        ' The rename comes after Close so the package no longer holds the file open.
        FileSystem.Rename(workbookFileName, outputFileName)
        Return outputFileName
    End Function

    Public Function GetNewAppDomainInstance() As ExcelOpenXML
        Dim domainSetup As AppDomainSetup = New AppDomainSetup()
        domainSetup.ApplicationBase = System.AppDomain.CurrentDomain.BaseDirectory.ToString()
        Dim domainZone As SecurityZone = SecurityZone.MyComputer
        Dim assemblyName As String = System.Reflection.Assembly.GetExecutingAssembly.FullName
        Dim newEvidence As Policy.Evidence
        ' The new domain's evidence copies the current domain's evidence, then adds the assembly
        ' name and the MyComputer zone.
        newEvidence = System.AppDomain.CurrentDomain.Evidence
        Dim domain As Policy.Evidence = New Policy.Evidence()
        domain = New Policy.Evidence(newEvidence)
        domain.AddAssembly(assemblyName)
        domain.AddHost(New Policy.Zone(domainZone))
        Dim newInstance As ExcelOpenXML
        ' The type name must be the assembly's namespace plus class name. Because the class is
        ' MarshalByRefObject, the caller receives a proxy.
        newInstance = AppDomain.CreateDomain("MIMEBEXAppDomain", domain, domainSetup).CreateInstanceAndUnwrap(assemblyName, "MIMEBEX.ExcelOpenXML")

        Return newInstance
    End Function

    Public Sub Close()
        ' Forces a collection and waits for finalizers; the instance holds no file handles of its
        ' own.
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

End Class
