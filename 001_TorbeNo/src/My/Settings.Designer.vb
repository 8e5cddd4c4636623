Option Strict On
Option Explicit On


Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.14.0.0"),
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property CopyLibraryFiles() As Boolean
            Get
                Return CType(Me("CopyLibraryFiles"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CopyLibraryFiles") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property KeepFolders() As Boolean
            Get
                Return CType(Me("KeepFolders"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("KeepFolders") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property CopyDrawings() As Boolean
            Get
                Return CType(Me("CopyDrawings"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CopyDrawings") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property CopyProjectFile() As Boolean
            Get
                Return CType(Me("CopyProjectFile"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CopyProjectFile") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UpdatePartNumber() As Boolean
            Get
                Return CType(Me("UpdatePartNumber"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UpdatePartNumber") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property NewDesignDir() As String
            Get
                Return CType(Me("NewDesignDir"), String)
            End Get
            Set(ByVal value As String)
                Me("NewDesignDir") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property FileNamePrefix() As Boolean
            Get
                Return CType(Me("FileNamePrefix"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("FileNamePrefix") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property FileNameReplace() As Boolean
            Get
                Return CType(Me("FileNameReplace"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("FileNameReplace") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property FileNameScheme() As Boolean
            Get
                Return CType(Me("FileNameScheme"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("FileNameScheme") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SelectedScheme() As String
            Get
                Return CType(Me("SelectedScheme"), String)
            End Get
            Set(ByVal value As String)
                Me("SelectedScheme") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property CopyLinkedFiles() As Boolean
            Get
                Return CType(Me("CopyLinkedFiles"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CopyLinkedFiles") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property AssemblyTag() As String
            Get
                Return CType(Me("AssemblyTag"), String)
            End Get
            Set(ByVal value As String)
                Me("AssemblyTag") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ResetRevision() As Boolean
            Get
                Return CType(Me("ResetRevision"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ResetRevision") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UseFileNames() As Boolean
            Get
                Return CType(Me("UseFileNames"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UseFileNames") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property NewRevision() As String
            Get
                Return CType(Me("NewRevision"), String)
            End Get
            Set(ByVal value As String)
                Me("NewRevision") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property NewRevisionStatus() As String
            Get
                Return CType(Me("NewRevisionStatus"), String)
            End Get
            Set(ByVal value As String)
                Me("NewRevisionStatus") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property NewRevisionDesignState() As Integer
            Get
                Return CType(Me("NewRevisionDesignState"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("NewRevisionDesignState") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property NewCreationDate() As Boolean
            Get
                Return CType(Me("NewCreationDate"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("NewCreationDate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>
        Public Property FormPositionMain() As Global.System.Drawing.Point
            Get
                Return CType(Me("FormPositionMain"), Global.System.Drawing.Point)
            End Get
            Set(ByVal value As Global.System.Drawing.Point)
                Me("FormPositionMain") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property CustomCCparts() As Boolean
            Get
                Return CType(Me("CustomCCparts"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CustomCCparts") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SearchWSP() As Boolean
            Get
                Return CType(Me("SearchWSP"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SearchWSP") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property StoreOldFileName() As Boolean
            Get
                Return CType(Me("StoreOldFileName"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("StoreOldFileName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property PackAndGo() As Boolean
            Get
                Return CType(Me("PackAndGo"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("PackAndGo") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property CopyHistory() As Boolean
            Get
                Return CType(Me("CopyHistory"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CopyHistory") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property FindAD() As Boolean
            Get
                Return CType(Me("FindAD"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("FindAD") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property RenameBrowserNodes() As Boolean
            Get
                Return CType(Me("RenameBrowserNodes"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("RenameBrowserNodes") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Filename")>
        Public Property SortingColumn() As String
            Get
                Return CType(Me("SortingColumn"), String)
            End Get
            Set(ByVal value As String)
                Me("SortingColumn") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("None")>
        Public Property SortingDirection() As String
            Get
                Return CType(Me("SortingDirection"), String)
            End Get
            Set(ByVal value As String)
                Me("SortingDirection") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property OpenCopy() As Boolean
            Get
                Return CType(Me("OpenCopy"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("OpenCopy") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property CreateLog() As Boolean
            Get
                Return CType(Me("CreateLog"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CreateLog") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property CompletionDialog() As Boolean
            Get
                Return CType(Me("CompletionDialog"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CompletionDialog") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property SubfolderSource() As Boolean
            Get
                Return CType(Me("SubfolderSource"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SubfolderSource") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.TorbeNo.My.MySettings
            Get
                Return Global.TorbeNo.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
