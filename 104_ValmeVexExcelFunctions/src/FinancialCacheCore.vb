Imports ValmeVex.Data
Imports ValmeVex.Data.MemoryDB
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration

Imports System.Data
Imports System.Collections.Generic


''' <summary>
''' This class is used to uniquely identify an Account in the Financial Cache.
''' It contains the Account Key and the Account Number PLUS the name of the Company which owns the account.
''' The Company field is necessary for multi-company Reports. In single company mode, the Company can be left blank.
''' </summary>
''' <remarks></remarks>
Public Class UniqueAccountId

    Implements IEquatable(Of UniqueAccountId)

    ''' <summary>
    ''' The Account's company.
    ''' This field is only necessary for multi-company reports.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Company As String

    ''' <summary>
    ''' The Account's Account Key
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AccountKey As String

    ''' <summary>
    ''' The Account's Account Number
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AccountNumber As String

    ''' <summary>
    ''' Initializes a new instance of the <see cref="UniqueAccountId"/> 
    ''' class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Company defaults to an empty string for single-company use.
        _Company = ""
    End Sub

    ''' <summary>
    ''' Indicates whether the current object is equal to another object.
    ''' </summary>
    ''' <param name="other">An object to compare with this object.</param>
    ''' <returns>
    ''' True if the current object is equal to the <paramref name="other"/> parameter.
    ''' </returns>
    Public Overloads Function Equals(ByVal other As UniqueAccountId) As Boolean Implements IEquatable(Of UniqueAccountId).Equals

        ' VB string "=" treats Nothing and "" as equal, so an unset Company matches a blank
        ' one. other must not be Nothing.
        Return other.AccountKey = Me.AccountKey AndAlso
            other.AccountNumber = Me.AccountNumber AndAlso
            other.Company = Me.Company

    End Function

End Class

#Region "Interfaces for external access to the Cache"

''' <summary>
''' Used to define the dimensional attributes used to identify AccountDimensionMemberships
''' during Cache Retrieval.
''' </summary>
''' <remarks></remarks>
Public Class DimensionMapping

    ''' <summary>
    ''' Plain holder of the dimensional attributes used to look up an account's dimension
    ''' memberships during cache retrieval.
    ''' </summary>
    Private _accountNumber As String
    Private _company As String
    Private _dataTable As String
    Private _dimensionView As String
    Private _dimensionCode As String

    Public Property AccountNumber As String
        Get
            Return _accountNumber
        End Get
        Set(value As String)
            _accountNumber = value
        End Set
    End Property

    Public Property Company As String
        Get
            Return _company
        End Get
        Set(value As String)
            _company = value
        End Set
    End Property

    Public Property DataTable As String
        Get
            Return _dataTable
        End Get
        Set(value As String)
            _dataTable = value
        End Set
    End Property

    Public Property DimensionView As String
        Get
            Return _dimensionView
        End Get
        Set(value As String)
            _dimensionView = value
        End Set
    End Property

    Public Property DimensionCode As String
        Get
            Return _dimensionCode
        End Get
        Set(value As String)
            _dimensionCode = value
        End Set
    End Property

End Class

#End Region

#Region "Interface for fetching the Account makeup of a Reporting Tree Unit"

''' <summary>
''' Looks up accounts that were requested but not found. A new AccountQueryUtilities is built on
''' every call from the stored memstore and config.
''' </summary>
Friend Class DefaultMissingAccountsConfiguration
    Implements IMissingAccountsConfiguration

    Private _memstore As MemStore
    Private _config As RDAConfiguration

    Public Sub New(memstore As MemStore, config As RDAConfiguration)
        _memstore = memstore
        _config = config
    End Sub

    Public Function GetMissingAccountDetails(reportDB As Database, missingAccountKeys As List(Of UniqueAccountId)) As IResultSet Implements IMissingAccountsConfiguration.GetMissingAccountDetails
        Dim query As New AccountQueryUtilities(_memstore, _config)
        Return query.GetAccountDetails(reportDB, missingAccountKeys)

    End Function

End Class

''' <summary>
''' Same lookup as DefaultMissingAccountsConfiguration, used for newly added account keys.
''' </summary>
Friend Class DefaultNewAccountsConfiguration
    Implements INewAccountsConfiguration

    Private _memstore As MemStore
    Private _config As RDAConfiguration

    Public Sub New(memstore As MemStore, config As RDAConfiguration)
        _memstore = memstore
        _config = config
    End Sub

    Public Function GetNewAccountDetails(reportDB As Database, newAccountKeys As List(Of UniqueAccountId)) As IResultSet Implements INewAccountsConfiguration.GetNewAccountDetails
        Dim query As New AccountQueryUtilities(_memstore, _config)
        Return query.GetAccountDetails(reportDB, newAccountKeys)
    End Function

End Class

#End Region

#Region "Class attributes"

''' <summary>
''' Holds only a company's code and name and has no behaviour.
''' </summary>
Friend Class Company
    ' Class simply wraps a company's Code and Name

    Property Code As String
    Property Name As String

End Class


#End Region
