' Declares one part of the main form class: logging objects, helper objects for database,
' encryption, IMAP mail and messaging access, state flags and a connection string, and the
' designer-held controls whose events the class can handle.
Option Explicit On
Imports SelviRex.Modules.Logging

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Logger"
    Private Logger As Logger
    ''' <summary>
    ''' Shared, so every frmMain instance sees one LogConfig held by the class, unlike the
    ''' per-instance Logger above.
    ''' </summary>
    Private Shared MyLogger As LogConfig
#End Region

#Region "Declarations"
    Private _database As SelviRex.EMLProfiler.clsDatabase
    Private _Encryption As SelviRex.EMLProfiler.clsEncryption
    Private _windream As SelviRex.EMLProfiler.clsWindream_allgemein
    Private _emailIMAP As SelviRex.EMLProfiler.clsEmailIMAP
    Private _LoadInProgress As Boolean
    Private _RunwithLocalemail As Boolean
    Private _SQLServerConString As String
    ''' <summary>
    ''' Not created here, so it stays Nothing until other code of the class assigns a list.
    ''' </summary>
    Private _Worklist As List(Of String)
    Private _limilab As SelviRex.Modules.Messaging.Limilab

#End Region

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of the class handle these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ARCHIVE_FOLDERTextBox As TextBox
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents ToolStripLabel5 As ToolStripLabel
    Friend WithEvents ToolStripEmailAccountID As ToolStripTextBox
    Friend WithEvents AUTH_TYPEComboBox As ComboBox
    Friend WithEvents btnCheckIMAPObjects As Button

End Class
