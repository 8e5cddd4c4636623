' Registers an Inventor add-in that puts a copy button and an about button on the Assembly
' ribbon's Assemble and Weld tabs, and runs an external copy executable with the active project's
' settings as quoted arguments. Activate creates the button definitions; on first load,
' AddToUserInterface checks the license and builds the shared panels, and a ribbon reset rebuilds
' them. When the copy button runs, helper objects loaded from DLL bytes check migration and
' suppression, library and workgroup paths go to temp files, and a background named-pipe listener
' answers the executable's requests until it sends EXIT. Deactivate removes the controls, removes
' the panels when no other tool uses them, and stops the listener. Option Strict Off lets the
' objects loaded at runtime be called late-bound by member name.
Option Strict Off
Imports System.Runtime.InteropServices
Imports Inventor
Imports System.Collections.Generic
Imports System.Linq
Imports System.IO
Imports System.IO.Pipes
Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Threading
Imports System.Windows.Forms


''' <summary>
'''   Standard application add-in server object to be used for implementing a customer add-in.
''' </summary>
<ProgId("InventorTorbeNo.StandardAddInServer"), Guid("609b34b3-eed7-4b66-a8e1-7f3f7a1f1a06")>
Public Class StandardAddInServer
    Implements ApplicationAddInServer

    ''' <summary>
    ''' All helper paths derive from the folder of this DLL; commonDir is a sibling of it, e.g. a
    ''' DLL in X\Addin\bin gives X\Addin\common-files.
    ''' </summary>
    Private AssemblyFolder As String = IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly.Location)
    Private commonDir As String = Directory.GetParent(AssemblyFolder).FullName & "\common-files"
    Private EldeVoDesignCopyPath As String = IO.Path.Combine(AssemblyFolder, "CopyDesign.exe")
    ''' <summary>
    ''' If this file exists, AddToUserInterface loads the license; the About button and LoadLicense
    ''' also load their objects from its bytes.
    ''' </summary>
    Private EldeVoActivationExist As String = IO.Path.Combine(AssemblyFolder, "EldevoConnect.dll")
    Private EldeVoMigrationPath As String = IO.Path.Combine(AssemblyFolder, "EldeVoMigration.dll")

#Region "global variables"

#Region "Declaration"
    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to the ribbon reset and button events.
    ''' </summary>
    Private WithEvents m_uiEvents As UserInterfaceEvents
    Private WithEvents m_fileEvents As FileUIEvents


    Private WithEvents m_TorbeNoButton As ButtonDefinition
    Private WithEvents m_EldeVoCDAboutButton As ButtonDefinition

    ''' <summary>
    ''' Kept so Deactivate can remove this add-in's controls from the same panels they were added
    ''' to.
    ''' </summary>
    Dim EldeVoAssemblepanel As RibbonPanel
    Dim EldeVoWeldpanel As RibbonPanel

    ''' <summary>
    ''' Stays False unless LoadLicense's date check passes; sent to the executable as the third
    ''' argument.
    ''' </summary>
    Private CDTlic As Boolean
    ''' <summary>
    ''' Built in Activate and passed to the license and about objects.
    ''' </summary>
    Private strVersion As String = Nothing

    Private iVersion As Integer
    ''' <summary>
    ''' Filled by MigratedFiles and passed as the seventh argument.
    ''' </summary>
    Private ignoreList As String = Nothing

    ''' <summary>
    ''' Shared by the UI thread and the listener task: True while the listener should loop, cleared
    ''' by an EXIT message or StopListening, and checked so a copy never starts a second listener.
    ''' </summary>
    Private _keepListening As Boolean = False
    Private _listenerTask As Task

    ''' <summary>
    ''' Reset at each copy and set to the raw EXIT message by the listener.
    ''' </summary>
    Private openNewCopy As String = Nothing

    ''' <summary>
    ''' Late-bound about object, created on the first About click and reused afterwards.
    ''' </summary>
    Private gi_EldevoAbout As Object
    Private gi_BrowserNodes As Object
#End Region
#End Region


#Region "ApplicationAddInServer Members"

    ''' <summary>
    '''   This method is first called by Inventor when it loads the AddIn.
    ''' </summary>
    ''' <param name="addInSiteObject">The AddInSite object that created this add-in instance.</param>
    ''' <param name="firstTime">Indicates whether the add-in has just been loaded (true) or is
    '''   being reloaded (false).</param>
    ''' <remarks>Implementors must cast the addInSiteObject to an
    '''   Inventor.ApplicationAddInSite in order to access the Inventor Application object from
    '''   the ApplicationAddInSite's Application property.</remarks>
    Public Sub Activate(ByVal addInSiteObject As ApplicationAddInSite, ByVal firstTime As Boolean) Implements ApplicationAddInServer.Activate
        ' Initialize Inventor Application object.
        g_inventorApplication = addInSiteObject.Application


        ' The major version chooses the icons and gates the vault check in the copy command (only
        ' above 25).
        iVersion = g_inventorApplication.SoftwareVersion.Major


        ' Icon work: load the 32x32 and 16x16 icons from the resources.
        Dim Icon32 As System.Drawing.Icon = My.Resources.CDT32white
        Dim Icon16 As System.Drawing.Icon = My.Resources.CDT16white

        Try
            ' Only major version 24 uses the transparent icons; every other version keeps the
            ' white ones.
            If iVersion = 24 Then
                Icon32 = My.Resources.CDT32transp
                Icon16 = My.Resources.CDT16transp
            End If
        Catch ex As Exception

        End Try

        Dim v17servicePack As String = Nothing
        ' Below major 21 the service pack is appended, e.g. display version plus " SP" and the
        ' pack; from 21 on the variable stays Nothing and adds nothing to the string.
        If g_inventorApplication.SoftwareVersion.Major < 21 Then
            v17servicePack = " SP" & g_inventorApplication.SoftwareVersion.ServicePack
        End If

        strVersion = "Inventor " & g_inventorApplication.SoftwareVersion.DisplayVersion & v17servicePack

        ' Sink for uiEvents object
        m_uiEvents = g_inventorApplication.UserInterfaceManager.UserInterfaceEvents

        ' Get command manager.
        Dim oControlDefs As ControlDefinitions
        oControlDefs = g_inventorApplication.CommandManager.ControlDefinitions

        ' Define IPictureDisp (as a stdole.StdPicture)
        Dim IconLarge As stdole.IPictureDisp
        Dim IconSmall As stdole.IPictureDisp


        ' AddButtonDefinition takes IPictureDisp images, so the resource icons are converted
        ' first.
        IconLarge = PictureDispConverter.ToIPictureDisp(Icon32)
        IconSmall = PictureDispConverter.ToIPictureDisp(Icon16)
        ' The internal names TorbeNoTool and TorbeNoAbout are matched
        ' again in Deactivate to find these controls.
        m_TorbeNoButton = oControlDefs.AddButtonDefinition("Copy Design" & System.Environment.NewLine & "Tool", "TorbeNoTool", CommandTypesEnum.kNonShapeEditCmdType, AddInClientID, "", "", IconSmall, IconLarge, ButtonDisplayEnum.kDisplayTextInLearningMode)
        With m_TorbeNoButton.ProgressiveToolTip
            .Description = "Copy the active assembly with new file and folder names!"
            .ExpandedDescription = "This tool can be used instead of all the existing copy tools.All options that you expect in a good copy design tool are there and if not,we will try to include them in the next release."
            ' The tooltip image is set only when the file is found, so a missing image still
            ' leaves a working tooltip.
            If IO.File.Exists(IO.Path.Combine(commonDir, "MainImage.png")) Then
                .Image = IO.Path.Combine(commonDir, "MainImage.png")
            End If
            .IsProgressive = True
            .Title = "Copy Design Tool"
        End With

        IconLarge = PictureDispConverter.ToIPictureDisp(My.Resources.About32)
        IconSmall = PictureDispConverter.ToIPictureDisp(My.Resources.About16)
        m_EldeVoCDAboutButton = oControlDefs.AddButtonDefinition("About Copy Design Tool", "TorbeNoAbout", CommandTypesEnum.kNonShapeEditCmdType, AddInClientID, "", "", IconSmall, IconLarge, ButtonDisplayEnum.kDisplayTextInLearningMode)
        With m_EldeVoCDAboutButton.ProgressiveToolTip
            .Title = "Copy Design Tool"
            .Description = "Find your Copy Design Tool license status"
        End With

        ' Sink for file events
        m_fileEvents = g_inventorApplication.FileUIEvents

        ' The ribbon is built only on a first-time load; after that, the reset handler rebuilds
        ' it.
        If firstTime Then
            AddToUserInterface()
        End If
    End Sub

    ''' <summary>
    '''   This method is called by Inventor when it unloads the AddIn. This is the
    '''   appropriate place to release Event Handlers.
    ''' </summary>
    Public Sub Deactivate() Implements ApplicationAddInServer.Deactivate

        ' Set when the shared Assemble panel also holds the publish tool's control, which keeps
        ' both panels from being deleted.
        Dim isPublishToolPresent As Boolean = False

        ' Teardown runs in one Try, so an exception at any step skips the later steps and is shown
        ' in a message box.
        Try
            m_TorbeNoButton.Delete()
            m_TorbeNoButton = Nothing
            m_EldeVoCDAboutButton.Delete()
            m_EldeVoCDAboutButton = Nothing

            If EldeVoAssemblepanel IsNot Nothing Then
                For Each oControl As CommandControl In EldeVoAssemblepanel.CommandControls
                    ' Another control with EldeVoPublishTool in the shared panel means the
                    ' panels must stay, so only this add-in's controls are removed.
                    If oControl.InternalName = "EldeVoPublishTool" Then isPublishToolPresent = True
                    If oControl.InternalName = "TorbeNoTool" Then oControl.Delete()
                Next
                ' The about button sits in the slideout, so it is searched there rather than among
                ' the main controls.
                For Each oControl As CommandControl In EldeVoAssemblepanel.SlideoutControls
                    If oControl.InternalName = "TorbeNoAbout" Then oControl.Delete()
                Next
            End If
            If EldeVoWeldpanel IsNot Nothing Then
                For Each oControl As CommandControl In EldeVoWeldpanel.CommandControls
                    If oControl.InternalName = "TorbeNoTool" Then oControl.Delete()
                Next
                For Each oControl As CommandControl In EldeVoWeldpanel.SlideoutControls
                    If oControl.InternalName = "TorbeNoAbout" Then oControl.Delete()
                Next
            End If
            If isPublishToolPresent = False Then
                Try
                    EldeVoAssemblepanel.Delete()
                    EldeVoWeldpanel.Delete()
                Catch
                    ' it twas not empty
                End Try
            End If
            ' Stop the pipe listener and release reference.
            StopListening()
            m_uiEvents = Nothing
            g_inventorApplication = Nothing

            ' Forcing a collection and waiting for finalizers releases the COM wrappers dropped
            ' above before the add-in unloads.
            GC.Collect()
            GC.WaitForPendingFinalizers()

        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Copy Design Tool")
        End Try
    End Sub

    ''' <summary>
    '''   This property is provided to allow the AddIn to expose an API of its own to other 
    '''   programs. Typically, this  would be done by implementing the AddIn's API 
    '''   interface in a class and returning 
    '''   that class object through this property.
    ''' </summary>
    ''' 
    ''' <value>
    '''   The automation interface that an add-in might want to make available to other 
    ''' programs.
    ''' </value>
    ''' 
    ''' <remarks>
    '''   By assigning an object to this property, the add-in is expose to other programs an 
    ''' Automation interface that they can use to extend their own functionality.
    ''' </remarks>
    Public ReadOnly Property Automation() As Object Implements ApplicationAddInServer.Automation
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    '''   This method is called by Inventor when a user presses a button associated to an 
    '''   add-in command or clicks one of the tool bar, tool bar button or command button to 
    '''   execute the command associated to it.
    ''' </summary>
    ''' <param name="commandID">The identifier of the pressed button.</param>
    Public Sub ExecuteCommand(ByVal commandID As Integer) Implements ApplicationAddInServer.ExecuteCommand
        ' Note:this method is now obsolete, you should use the 
        ' ControlDefinition functionality for implementing commands.
    End Sub

#End Region

#Region "User interface definition"

    ''' <summary>
    ''' Checks the license (only when the connect DLL is present), then finds or creates the shared
    ''' panel on both tabs and adds both buttons; it runs on first activation and on every ribbon
    ''' reset.
    ''' </summary>
    Private Sub AddToUserInterface()

        If IO.File.Exists(EldeVoActivationExist) Then

            Dim activationIsActive As Boolean

            Try
                ' The read sits inside a Try, so when no add-in has this id, activationIsActive
                ' stays False.
                activationIsActive = g_inventorApplication.ApplicationAddIns.ItemById("{3AD251E3-02DD-4B8C-8882-86C97C80E00C}").Activated
            Catch ex As Exception
            End Try

            ' When that add-in is active, Newtonsoft.Json is loaded at once; otherwise a resolve
            ' handler supplies it on demand from the same folder.
            If activationIsActive Then
                [Assembly].LoadFrom(IO.Path.Combine(My.Application.Info.DirectoryPath, "Newtonsoft.Json.dll"))
            Else
                AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf MyResolveEventHandler
            End If

            Try

                ' On failure a message is shown, CDTlic keeps its value, and the ribbon is still
                ' built.
                LoadLicense()

            Catch ex As Exception
                MessageBox.Show("Unable to load license", "Copy Design Tool")
            End Try
        End If

        Dim editRibbon As Ribbon
        editRibbon = g_inventorApplication.UserInterfaceManager.Ribbons.Item("Assembly")

        Dim editTabAssemble As RibbonTab
        editTabAssemble = editRibbon.RibbonTabs.Item("id_TabAssemble")

        Dim editTabWeld As RibbonTab
        editTabWeld = editRibbon.RibbonTabs.Item("id_TabWeld")

        ' Item throws when the panel is missing, so the Catch creates it beside
        ' id_PanelP_ShowPanels under a shared internal name that other tools can find.
        Try
            EldeVoAssemblepanel = editTabAssemble.RibbonPanels.Item("RibbonUIEldeVoPanel")
        Catch ex As Exception
            EldeVoAssemblepanel = editTabAssemble.RibbonPanels.Add("EldeVo", "RibbonUIEldeVoPanel", Globals.AddInClientID, "id_PanelP_ShowPanels")
        End Try
        Try
            EldeVoWeldpanel = editTabWeld.RibbonPanels.Item("RibbonUIEldeVoPanel")
        Catch ex As Exception
            EldeVoWeldpanel = editTabWeld.RibbonPanels.Add("EldeVo", "RibbonUIEldeVoPanel", Globals.AddInClientID, "id_PanelP_ShowPanels")
        End Try


        ' The same two definitions go on both tabs, the tool in the main controls and the about
        ' button in the slideout, matching where Deactivate looks.
        EldeVoAssemblepanel.CommandControls.AddButton(m_TorbeNoButton)
        EldeVoAssemblepanel.SlideoutControls.AddButton(m_EldeVoCDAboutButton)
        EldeVoWeldpanel.CommandControls.AddButton(m_TorbeNoButton)
        EldeVoWeldpanel.SlideoutControls.AddButton(m_EldeVoCDAboutButton)

    End Sub

    Private Sub m_uiEvents_OnResetRibbonInterface(ByVal Context As Inventor.NameValueMap) Handles m_uiEvents.OnResetRibbonInterface
        ' Recreate the user-interface elements.
        AddToUserInterface()
    End Sub

#End Region

#Region "button functions"
    Private Sub m_TorbeNoButton_OnExecute(Context As NameValueMap) Handles m_TorbeNoButton.OnExecute
        ' ActiveEditDocument may be a subassembly edited in place; if its file name is not an
        ' existing file, e.g. never saved, the top-level document is used.
        Dim selectedassemblypath As String = g_inventorApplication.ActiveEditDocument.FullFileName

        If Not IO.File.Exists(selectedassemblypath) Then
            selectedassemblypath = g_inventorApplication.ActiveDocument.FullFileName
        End If

        openNewCopy = Nothing

        Dim ContentCenterPath As String = Nothing
        Dim tempcContentCenterPath As String = Nothing
        Dim designprojectPath As String = Nothing
        Dim accessMode As ContentCenterAccessOptionEnum = Nothing

        Try
            ' If this fails, tempcContentCenterPath stays Nothing and MakeArg later sends it as
            ' "<EMPTY>".
            g_inventorApplication.ContentCenterOptions.GetAccessOption(accessMode, ContentCenterPath)
            tempcContentCenterPath = ContentCenterPath
        Catch ex As Exception

        End Try

        Dim designProjectManager As DesignProjectManager
        Dim designProject As DesignProject
        designProjectManager = g_inventorApplication.DesignProjectManager
        designProject = designProjectManager.ActiveDesignProject

        Dim workSpacePath As String = designProject.WorkspacePath
        designprojectPath = designProject.FullFileName
        Dim designprojectName As String = designProject.Name

        Dim projectContentCenterPath As String = designProject.ContentCenterPath
        Dim DesignDataPath As String = designProject.DesignDataPath
        Dim ProjectLibraryPath As String = ""

        ' Each library becomes a "Name;Path" line; a path starting with ".\" is resolved against
        ' the folder holding the parent's workspace path, e.g. ".\Lib" with workspace C:\P\Work
        ' gives C:\P\Lib.
        If designProject.LibraryPaths.Count > 0 Then
            Dim lpaths As New List(Of String)
            For Each libpath As ProjectPath In designProject.LibraryPaths
                Dim tempLpath As String = libpath.Path
                If libpath.Path.StartsWith(".\") Then
                    Dim newStr As String = libpath.Path.Replace(".\", "")
                    tempLpath = IO.Path.Combine(IO.Path.GetDirectoryName(libpath.Parent.WorkspacePath), newStr)
                End If
                lpaths.Add(libpath.Name & ";" & tempLpath)
            Next
            ' Only the temp file's path is passed; with no libraries the argument stays empty.
            ProjectLibraryPath = WriteToTempFile(lpaths)
        End If

        Dim ProjectWorkgroupPath As String = ""

        If designProject.WorkgroupPaths.Count > 0 Then
            Dim wgpaths As New List(Of String)
            ' The COM collection is indexed from 1 through Count.
            For i As Integer = 1 To designProject.WorkgroupPaths.Count
                wgpaths.Add(designProject.WorkgroupPaths.Item(i).Name & ";" & designProject.WorkgroupPaths.Item(i).Path)
            Next
            ProjectWorkgroupPath = WriteToTempFile(wgpaths)
        End If


        Dim migration As String = "0"

        ' The migration state becomes a string argument; 3 ends the command before anything is
        ' saved or started, and any value outside 0 to 3 leaves "0".
        Select Case MigratedFiles()

            Case 0
                migration = "0"
            Case 1
                migration = "1"
            Case 2
                migration = "2"
            Case 3
                Exit Sub
        End Select

        ' This reuses the object MigratedFiles just created; the count only triggers a warning and
        ' the copy still goes on.
        Dim supressedItems As Integer = SuppressedFiles()

        If supressedItems > 0 Then
            MessageBox.Show(CStr(supressedItems) & " suppressed documents found!" & vbNewLine & "Unsupress to make a good copy.", "Copy Design Tool", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' Silent mode suppresses dialogs while properties are read and the document is saved; the
        ' earlier setting is restored on both paths below.
        Dim silence As Boolean = g_inventorApplication.SilentOperation
        g_inventorApplication.SilentOperation = True
        Dim askToRename As Boolean = False
        Try
            ' A missing property or property set throws and leaves askToRename False.
            askToRename = CBool(g_inventorApplication.ActiveEditDocument.PropertySets.Item("D5CDD505-2E9C-101B-9397-08002B2CF9AE").Item("RenameBrowserNodes").Value)
        Catch ex As Exception
        End Try

        ' If the user agrees, the nodes are renamed, the flag property is removed and no copy
        ' runs; answering No continues with the copy.
        If askToRename AndAlso MessageBox.Show("Rename Browser Nodes?", "Eldevo Copy Design Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            RenameBrowserNodes()
            Try
                g_inventorApplication.ActiveEditDocument.PropertySets.Item("D5CDD505-2E9C-101B-9397-08002B2CF9AE").Item("RenameBrowserNodes").Delete()
            Catch ex As Exception
            End Try
            g_inventorApplication.SilentOperation = silence
            Exit Sub
        End If

        ' Errors from adding the set (it exists after an earlier copy) or saving are ignored so
        ' the copy can still start.
        Try
            g_inventorApplication.ActiveEditDocument.PropertySets.Add("CDT History")
        Catch ex As Exception
        End Try
        Try
            g_inventorApplication.ActiveEditDocument.Save()
        Catch ex As Exception
        End Try
        g_inventorApplication.SilentOperation = silence


        ' The listener starts only if none is running; because EXIT clears the flag, a later copy
        ' starts a new one.
        If Not _keepListening Then
            _keepListening = True
            _listenerTask = Task.Run(Sub() StartListening())
        End If

        Dim isActive As Boolean

        Try
            ' If no add-in has this id, isActive stays False.
            isActive = g_inventorApplication.ApplicationAddIns.ItemById("{48B682BC-42E6-4953-84C5-3D253B52E77B}").Activated
        Catch ex As Exception
        End Try

        Dim vaultType As Integer = 0

        ' vaultType stays 0 unless that add-in is active, the major version is above 25 and the
        ' project is in vault mode; only then does findVaultVersion supply 1, 2 or 4.
        If isActive And iVersion > 25 Then
            If designProjectManager.ActiveDesignProject.ProjectType = MultiUserModeEnum.kVaultMode Then
                vaultType = findVaultVersion()
            End If
        End If

        ' The executable reads these by position, so their order is fixed: assembly, migration,
        ' license flag, project file, project and option content-center paths, ignore list,
        ' workspace, design data, library temp file, project name, workgroup temp file, vault
        ' type.
        Dim arguments As String() = {
            selectedassemblypath,
            migration,
            CDTlic.ToString,
            designprojectPath,
            projectContentCenterPath,
            tempcContentCenterPath,
            ignoreList,
            workSpacePath,
            DesignDataPath,
            ProjectLibraryPath,
            designprojectName,
            ProjectWorkgroupPath,
            vaultType.ToString
        }


        Dim proc As New Process()
        proc.StartInfo.FileName = EldeVoDesignCopyPath
        proc.StartInfo.UseShellExecute = False
        proc.EnableRaisingEvents = True

        ' Each value is quoted by MakeArg and the values are joined with spaces into one command
        ' line.
        proc.StartInfo.Arguments = String.Join(" ", arguments.Select(AddressOf MakeArg))
        ' EnableRaisingEvents above is what makes Exited fire when the executable ends.
        AddHandler proc.Exited, AddressOf Proc_Exited
        proc.Start()

    End Sub

    ''' <summary>
    ''' The connect DLL is loaded from bytes only on the first click; later clicks reuse the object,
    ''' refresh its properties and call StartActivation again through reflection.
    ''' </summary>
    Private Sub m_EldeVoCDAboutButton_OnExecute(Context As NameValueMap) Handles m_EldeVoCDAboutButton.OnExecute
        If gi_EldevoAbout Is Nothing Then
            Dim progID As String = "EldevoConnect.clsConnections"
            Dim binaryData = System.IO.File.ReadAllBytes(EldeVoActivationExist)
            Dim ass1 As System.Reflection.Assembly = System.Reflection.Assembly.Load(binaryData)

            Dim t1 As Type
            t1 = ass1.[GetType](progID)
            gi_EldevoAbout = Activator.CreateInstance(t1)
        End If

        gi_EldevoAbout.Version = strVersion
        gi_EldevoAbout.App = "Copy Design Tool"
        gi_EldevoAbout.Assypath = AssemblyFolder
        gi_EldevoAbout.CommonAppPath = commonDir
        gi_EldevoAbout.GetType().GetMethod("StartActivation").Invoke(gi_EldevoAbout, Nothing)
    End Sub
#End Region

#Region "Help"
    ''' <summary>
    ''' Both help handlers open the same web page and mark the event handled, so the default help is
    ''' not shown.
    ''' </summary>
    Private Sub m_TorbeNoButton_OnHelp(Context As NameValueMap, ByRef HandlingCode As HandlingCodeEnum) Handles m_TorbeNoButton.OnHelp
        Process.Start("https://www.eldevo.com")
        HandlingCode = HandlingCodeEnum.kEventHandled
    End Sub

    Private Sub m_EldeVoCDAboutButton_OnHelp(Context As NameValueMap, ByRef HandlingCode As HandlingCodeEnum) Handles m_EldeVoCDAboutButton.OnHelp
        Process.Start("https://www.eldevo.com")
        HandlingCode = HandlingCodeEnum.kEventHandled
    End Sub

#End Region

#Region "migration"

    ''' <summary>
    ''' Created on the first MigratedFiles call and reused; until then SuppressedFiles returns 0.
    ''' </summary>
    Dim gi_EldeVoMigration
    Public Function MigratedFiles() As Integer
        If gi_EldeVoMigration Is Nothing Then
            ' Loading from bytes rather than from the path means the assembly file is not locked
            ' on disk.
            Dim migrationAssembly As System.Reflection.Assembly = System.Reflection.Assembly.Load(System.IO.File.ReadAllBytes(EldeVoMigrationPath))
            gi_EldeVoMigration = migrationAssembly.CreateInstance("MatPropMigration.MigrationManager")
        End If
        gi_EldeVoMigration.IV = g_inventorApplication
        gi_EldeVoMigration.CommonFilesPath = commonDir
        ' The caller interprets the returned state; the ignore list is read after the check has
        ' run.
        Dim migrationState As Integer = gi_EldeVoMigration.CheckMigration
        ignoreList = gi_EldeVoMigration.ignoreList
        Return migrationState
    End Function

    Public Function SuppressedFiles() As Integer

        If gi_EldeVoMigration Is Nothing Then
            Return 0
        Else
            Return gi_EldeVoMigration.CheckSuppressing
        End If

    End Function

    Public Sub RenameBrowserNodes()

        ' Unlike MigratedFiles, this loads a fresh copy of the assembly on every call instead of
        ' using the cached object.
        Dim migrationAssembly As System.Reflection.Assembly = System.Reflection.Assembly.Load(System.IO.File.ReadAllBytes(EldeVoMigrationPath))
        Dim browserNodes = migrationAssembly.CreateInstance("MatPropMigration.BrowserNodes")
        browserNodes.RenameBrowserNodes(g_inventorApplication)

    End Sub

#End Region

#Region "helper functions"
    ''' <summary>
    ''' Writes one line per item to a new temp file and returns its path for the executable to read;
    ''' GetTempFileName creates the file empty, so appending starts at the beginning.
    ''' </summary>
    Public Function WriteToTempFile(Data As List(Of String)) As String
        Dim tempFile = IO.Path.GetTempFileName()
        Dim fileStream As FileStream = New FileStream(tempFile, FileMode.Append, FileAccess.Write)
        Dim streamWriter As StreamWriter = New StreamWriter(fileStream)
        streamWriter.BaseStream.Seek(0, SeekOrigin.End)
        For Each dataItem In Data
            streamWriter.WriteLine(dataItem)
        Next
        streamWriter.Flush()
        streamWriter.Close()
        Return tempFile

    End Function

    ''' <summary>
    ''' Creates the security object from the connect DLL's bytes; it can only set CDTlic to True and
    ''' never resets it to False.
    ''' </summary>
    Public Sub LoadLicense()

        Dim progID As String = "EldevoConnect.SecurityManager"
        Dim binaryData = System.IO.File.ReadAllBytes(EldeVoActivationExist)
        Dim ass1 As System.Reflection.Assembly = System.Reflection.Assembly.Load(binaryData)

        Dim gi_eldeVoSecurity
        gi_eldeVoSecurity = ass1.CreateInstance(progID)

        gi_eldeVoSecurity.InventorVersion = strVersion
        gi_eldeVoSecurity.App = "Copy Design Tool"

        If CBool(gi_eldeVoSecurity.CheckDate) Then
            CDTlic = True
        End If

    End Sub

    Function MyResolveEventHandler(sender As Object, args As ResolveEventArgs) As [Assembly]
        Dim Newtonsoft As String = My.Application.Info.DirectoryPath
        Newtonsoft = IO.Path.Combine(Newtonsoft, "Newtonsoft.Json.dll")

        ' Only names containing "Newtonsoft" are resolved here; returning Nothing leaves any other
        ' resolve failure as it was.
        If args.Name.Contains("Newtonsoft") Then
            Return [Assembly].LoadFrom(Newtonsoft)
        Else
            Return Nothing
        End If
    End Function

    Private Sub Proc_Exited(sender As Object, e As EventArgs)
        Dim proc As Process = DirectCast(sender, Process)

        ' Only exit code 1 triggers a message; every other code is ignored.
        Select Case proc.ExitCode
            Case 1
                MsgBox("Error in string")
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Each loop creates one single-instance message-mode pipe, accepts one client, reads one line,
    ''' writes at most one reply, then disposes the pipe and creates a new one.
    ''' </summary>
    Private Sub StartListening()
        While _keepListening
            Using pipeServer As New NamedPipeServerStream("EldeVoCopyPipe", PipeDirection.InOut, 1, PipeTransmissionMode.Message, PipeOptions.Asynchronous)
                Try
                    ' This blocks until a client connects; StopListening connects a throwaway
                    ' client to release it, and the flag check below then ends the loop.
                    pipeServer.WaitForConnection()
                Catch
                    ' Pipe was closed (waiting canceled)
                    Continue While
                End Try

                If Not _keepListening Then
                    Exit While
                End If
                Dim message As String
                Using sr As New StreamReader(pipeServer)
                    Using sw As New StreamWriter(pipeServer)
                        sw.AutoFlush = True
                        message = sr.ReadLine()

                        ' An empty line gets no reply; the pipe is disposed and the loop waits for
                        ' the next client.
                        If String.IsNullOrWhiteSpace(message) Then
                            Continue While
                        End If
                        Select Case True
                            ' EXIT may be followed directly by a path, e.g. "EXITC:\a.iam" gives
                            ' C:\a.iam after Substring(4); CLOSE is replied first, the file is
                            ' opened visibly if it exists, and the listener stops.
                            Case message.StartsWith("EXIT", StringComparison.OrdinalIgnoreCase)
                                openNewCopy = message
                                sw.WriteLine("CLOSE")
                                If message.Length > 4 Then
                                    Dim newfilePath As String = message.Substring(4)
                                    If IO.File.Exists(newfilePath) Then
                                        g_inventorApplication.Documents.Open(newfilePath, True)
                                    End If
                                End If
                                _keepListening = False
                                Exit While
                            Case message.Equals("GET_SCHEMES", StringComparison.OrdinalIgnoreCase)
                                sw.WriteLine(getNumberingSchemes())
                            ' The expected format is GET_NUMBERS;scheme;count;argument, e.g.
                            ' "GET_NUMBERS;Std;3;X" calls getNumbers("Std", 3, "X").
                            Case message.StartsWith("GET_NUMBERS", StringComparison.OrdinalIgnoreCase)
                                Dim splittedLine As String() = message.Split(";")
                                sw.WriteLine(getNumbers(splittedLine(1), Integer.Parse(splittedLine(2)), splittedLine(3)))
                            Case Else
                                ' Unknown commands still get a fixed reply, so the client is not
                                ' left waiting for a line.
                                sw.WriteLine("ONBEKEND_COMMAND")
                        End Select

                    End Using
                End Using

            End Using
        End While
    End Sub

    ''' <summary>
    ''' Clearing the flag first means that when the dummy connection releases WaitForConnection, the
    ''' listener exits instead of serving it.
    ''' </summary>
    Public Sub StopListening()
        _keepListening = False

        'Vang een uitzondering op omdat de main thread nog verbinding wil maken maar de luisteraar al gestopt is
        Try
            ' Connecting within 200 ms releases the blocked listener; any failure, such as no
            ' listener running, is swallowed.
            Using pipeClient As New NamedPipeClientStream(".", "EldeVoCopyPipe", PipeDirection.Out)
                pipeClient.Connect(200)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The result is sent as the last argument; the caller sends 0 when this check is not run.
    ''' </summary>
    Public Function findVaultVersion() As Integer
        Try
            If EldevoVault.VaultManager.Helpers.VaultVersion() Then
                Return 2 'vault 2024 or higher
            Else
                Return 1 'vault 2023 or lower
            End If
        Catch ex As Exception
            Return 4 'not in this machine
        End Try
    End Function

    ''' <summary>
    ''' On failure this returns Nothing, and WriteLine of Nothing sends an empty line, so the client
    ''' still gets a reply.
    ''' </summary>
    Public Function getNumberingSchemes() As String
        Try
            Return EldevoVault.VaultManager.Helpers.NumberingSchemes()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' As with the schemes, failure gives Nothing and therefore an empty reply line.
    ''' </summary>
    Public Function getNumbers(Scheme As String, Count As Integer, SchemeArg As String) As String
        Try
            Return EldevoVault.VaultManager.Helpers.NumberGenerator(Scheme, Count, SchemeArg)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Empty values become "&lt;EMPTY&gt;" so every position is kept; a trailing backslash is
    ''' doubled so it does not escape the closing quote, e.g. C:\Work\ becomes "C:\Work\\", which
    ''' the command-line parser reads back as C:\Work\.
    ''' </summary>
    Private Function MakeArg(value As String) As String
        If String.IsNullOrEmpty(value) Then value = "<EMPTY>"
        If value.EndsWith("\") Then value += "\"
        Return String.Format("""{0}""", value)
    End Function

#End Region

End Class
