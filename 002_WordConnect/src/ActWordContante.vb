' Declares the shared enumerations and the license key record used across the program; it holds
' only type declarations and no behavior.
#Region "Imports"
Imports Microsoft.Win32
Imports System.IO.Directory
#End Region


Public Enum enumSource
    CurrentLookup
    AllContacts
    CurrentContact
End Enum

#Region "enums and constants"
Public Enum enumPath
    Attachments
    Backup
    Layouts
    Queries
    Reports
    Templates
    PAD
End Enum
Public Enum enumNames
    ContactDetailView
    ContactDetailToolBar
    ContactListView
    ContactListToolBar
    GroupDetailView
    GroupDetailToolBar
    GroupListView
    GroupListToolBar
    CompanyDetailView
    CompanyDetailToolBar
    CompanyListView
    CompanyListToolBar
    OpportunityView
    TaskView
    CalendarView
End Enum
Public Enum enumActVersion
    German
    US
    Dutch
    French
    Spanish
End Enum
''' <summary>
''' Members have no explicit values, so they number from 0 for Contact to 6 for Unknown.
''' </summary>
Public Enum Source
    Contact    'Detailansicht
    Company    'Firmendetailansicht
    Group     'Gruppendetailansicht
    History    'Aktivitätendetailanischt
    Opportunity    'Verkaufschancendetailansicht
    Product    'Produktdetailansicht
    Unknown
End Enum
''' <summary>
''' Groups license key fields as plain members; Dim inside a Structure makes each field Public.
''' </summary>
Public Structure LicKeyData
    Dim Name1 As String
    Dim Name2 As String
    Dim Name3 As String
    Dim OrgName3 As String
    Dim Key As String
    Dim ProductID As Integer
    Dim Licenses As Integer
    Dim Serial As Integer
    Dim VersionMajor As Integer
    Dim VersionMinor As Integer
End Structure
#End Region
