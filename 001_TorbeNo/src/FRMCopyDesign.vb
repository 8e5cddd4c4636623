' Declares the shared instance state of a Windows Forms dialog built on Inventor's Apprentice API:
' a held document, project and path strings, flags, counters and a two-dimensional string table.
' It also adds a P/Invoke wrapper around OleSavePictureFile from oleaut32. Every method of this
' partial form sees the same fields.
Option Strict Off
Option Explicit On
Imports Inventor
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports stdole
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FRMCopyDesign
    Inherits System.Windows.Forms.Form

#Region "Global variables"

    ''' <summary>
    ''' Apprentice document held by the form; like the other reference fields, it is Nothing until
    ''' assigned.
    ''' </summary>
    Private oADoc As ApprenticeServerDocument

    Private fileNameSchemes As String
    ''' <summary>
    ''' Class-level Dim declares a Private field, so these fields have the same access as those
    ''' marked Private.
    ''' </summary>
    Dim LogFile As String

    Dim ttMessage1 As String
    Dim ttMessage2 As String
    Dim bSourcePath As Boolean
    Dim bDrawingCopy As Boolean

    Const MAX_PATH As Integer = 252

    Dim bSP As Boolean
    Dim TotalD As Integer
    Dim bTotalID As Boolean

    'for choice to find drawings of parts
    Private oDialogExist As Boolean
    Private strNewProjectFile As String
    Private ipjProblem As Boolean

    ''' <summary>
    ''' Like arrSchemes, this stays Nothing until it is dimensioned, so code reading it must run after
    ''' that.
    ''' </summary>
    Dim oDrawingListCompare(,) As String

    Dim SubFolder As String
    Dim oInvVersion As Integer
    Dim IsVaultProject As Boolean
    Dim _nietStarten As Boolean

    Dim NSitems As String

    Private oAssyFile As String
    Private sMigration As String
    Private CDTlic As Boolean

    Private ProjectFile As String
    Dim FolderPathCC As String
    Dim FolderCClibrary As String
    Dim ignoreList As String

    Dim WorkSpacePath As String
    Dim DesignDataPath As String

    Private LibraryPath As String
    Private ProjectName As String
    Private WorkgroupPath As String

    Dim VaultType As Integer

#End Region

#Region "Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer

#End Region

    ''' <summary>
    ''' PreserveSig False turns a failing HRESULT into a thrown exception instead of a return value,
    ''' and ExactSpelling looks up only this entry name. The filename is passed as a BSTR.
    ''' </summary>
    <DllImport("oleaut32.dll", EntryPoint:="OleSavePictureFile", ExactSpelling:=True, SetLastError:=True, PreserveSig:=False)>
    Public Shared Sub OleSavePictureFile(ByVal Picture As stdole.IPictureDisp, <MarshalAs(UnmanagedType.BStr)> ByVal filename As String)
    End Sub

End Class
