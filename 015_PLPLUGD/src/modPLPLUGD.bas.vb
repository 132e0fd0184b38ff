' Holds plug-in-wide state: the resources, the loaded flag, the SQL Server flag and the data
' access object.
Imports System.Windows.Forms
Imports PLLIB
Imports ADOR
Module modPLPLUGD
    Public GLOB As CResxPLPLUGD
    Public gblnPVSDBMngrAlreadyLoaded As Boolean
    Public gblnUsingSQLServerSVD As Boolean
    Public GData As CData
End Module
