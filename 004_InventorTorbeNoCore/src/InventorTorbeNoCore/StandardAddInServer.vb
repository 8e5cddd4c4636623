' An Inventor add-in that puts a copy-design button and an about button on two assembly ribbon
' panels, and hands the active document to the external CopyDesign.exe. Activate builds the button
' definitions from icons in a shared folder, and AddToUserInterface loads the license helper and
' places the buttons on first load and after each ribbon reset. A copy click collects the project,
' content center, library and workgroup paths, runs a migration check through a migration assembly
' loaded at run time, saves the document and starts the executable with thirteen quoted positional
' arguments. A named-pipe listener on a background thread then serves the tool's requests for
' numbering schemes and numbers, and opens the new copy when it gets an EXIT line. Deactivate
' removes the controls and panels and wakes the listener so its loop can end.
Imports Inventor
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Pipes
Imports System.Diagnostics
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports EldevoVault
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Windows.Forms

Namespace InventorTorbeNoCore
    ''' <summary>
    ''' The GUID and ProgId are the COM identity under which Inventor creates this add-in server.
    ''' </summary>
    <GuidAttribute("b46b8f81-e1e2-468d-aedc-05454f1eb6eb"), ProgIdAttribute("InventorTorbeNoCore.StandardAddInServer")> _
    Public Class StandardAddInServer
        Implements Inventor.ApplicationAddInServer

        ''' <summary>
        ''' Both panels use the internal name "RibbonUIEldeVoPanel" and get the same two button
        ''' definitions, so each button shows on the Assemble tab and on the Weld tab.
        ''' </summary>
        Private EldeVoAssemblepanel As RibbonPanel
        Private EldeVoWeldpanel As RibbonPanel
        Dim AssemblyFolder As String = IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim LibFolder As String = IO.Path.Combine(AssemblyFolder, "Lib")
        ''' <summary>
        ''' commonDir is a sibling of the add-in folder: with the DLL in X\Addin, it becomes
        ''' X\common-files, and the icons, tooltip image and helper paths all come from there.
        ''' </summary>
        Dim commonDir As String = (Directory.GetParent(AssemblyFolder).FullName) & "\common-files"
        Dim EldeVoDesignCopyPath As String = IO.Path.Combine(AssemblyFolder, "CopyDesign.exe")
        ''' <summary>
        ''' Despite its name this holds a path. Whether that DLL exists decides if the license is
        ''' loaded, and the About button loads its helper class from it.
        ''' </summary>
        Dim EldeVoActivationExist As String = IO.Path.Combine(AssemblyFolder, "EldevoConnect.dll")
        Dim EldeVoMigrationPath As String = IO.Path.Combine(AssemblyFolder, "EldeVoMigrationCore.dll")
        ''' <summary>
        ''' Only LoadLicense sets this, and only to True. It reaches the external tool as the text
        ''' "True" or "False" in the third argument.
        ''' </summary>
        Dim CDTlic As Boolean
        Dim strVersion As String = Nothing
        Dim iVersion As Integer
        ''' <summary>
        ''' MigratedFiles fills this from the migration object. It goes out as the seventh argument,
        ''' and a Nothing value becomes "&lt;EMPTY&gt;" through MakeArg.
        ''' </summary>
        Dim ignoreList As String = Nothing
        ''' <summary>
        ''' This flag both keeps the pipe loop running and tells the copy handler whether a new
        ''' listener must be started.
        ''' </summary>
        Private _keepListening As Boolean = False
        Private _listenerTask As Task
        ''' <summary>
        ''' Each copy click resets this, and the listener stores the last EXIT line it received
        ''' here.
        ''' </summary>
        Private openNewCopy As String = Nothing
        ''' <summary>
        ''' These late-bound helper objects are created on first use from assemblies read as bytes,
        ''' then reused on later calls.
        ''' </summary>
        Dim gi_EldeVoMigration
        Dim gi_EldevoAbout
        Dim gi_BrowserNodes
        ' Events
        Private WithEvents m_uiEvents As UserInterfaceEvents
        Private WithEvents m_fileEvents As FileUIEvents
        Private WithEvents m_TorbeNoButton As ButtonDefinition
        Private WithEvents m_EldeVoCDAboutButton As ButtonDefinition


#Region "ApplicationAddInServer Members"

        ''' <summary>
        ''' The button definitions are created on every load, but they are placed on the ribbon only
        ''' when firstTime is True. After that, only a ribbon reset calls AddToUserInterface again.
        ''' </summary>
        Public Sub Activate(ByVal addInSiteObject As Inventor.ApplicationAddInSite, ByVal firstTime As Boolean) Implements Inventor.ApplicationAddInServer.Activate
            ' This method is called by Inventor when it loads the AddIn.
            ' The AddIn should use the passed-in applicationAddInSite object to
            ' do any housekeeping work.

            g_inventorApplication = addInSiteObject.Application
            ' The major version gates the Apprentice Server check and the Vault project check. The
            ' display string is what the license and about helpers receive.
            iVersion = g_inventorApplication.SoftwareVersion.Major
            strVersion = "Inventor " & g_inventorApplication.SoftwareVersion.DisplayVersion

            ' Storing the events object in a WithEvents field is what connects
            ' m_uiEvents_OnResetRibbonInterface.
            m_uiEvents = g_inventorApplication.UserInterfaceManager.UserInterfaceEvents

            Dim oCmdDefs As ControlDefinitions = g_inventorApplication.CommandManager.ControlDefinitions
            ' Icons go through LoadBitmapNoLock so the .ico files are not kept open. If an icon
            ' file is missing, ReadAllBytes throws and activation stops here.
            Dim ButtonPicture As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(LoadBitmapNoLock(commonDir & "\CDT32white.ico"))
            Dim ButtonSmallPicture As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(LoadBitmapNoLock(commonDir & "\CDT16white.ico"))
            ' Deactivate looks controls up by the internal name "TorbeNoTool".
            ' "TorbeNoAbout" below is used the same way.
            m_TorbeNoButton = oCmdDefs.AddButtonDefinition("Copy Design" & System.Environment.NewLine & "Tool", "TorbeNoTool", CommandTypesEnum.kShapeEditCmdType, g_addInClientID, "", "", ButtonSmallPicture, ButtonPicture, ButtonDisplayEnum.kAlwaysDisplayText)
            With m_TorbeNoButton.ProgressiveToolTip
                .Description = "Copy the active assembly with new file and folder names!"
                .ExpandedDescription = "This tool can be used instead of all the existing copy tools." & "All options that you expect in a good copy design tool are there and if not,we will try to include them in the next release."
                ' The expanded tooltip gets an image only when MainImage.png is present in
                ' commonDir.
                If IO.File.Exists(IO.Path.Combine(commonDir, "MainImage.png")) Then
                    .Image = IO.Path.Combine(commonDir, "MainImage.png")
                End If
                .IsProgressive = True
                .Title = "Copy Design Tool"
            End With
            ' The picture variables are reused here for the About button's large and small icons.
            ButtonPicture = PictureDispConverter.ToIPictureDisp(LoadBitmapNoLock(commonDir & "\About32.ico"))
            ButtonSmallPicture = PictureDispConverter.ToIPictureDisp(LoadBitmapNoLock(commonDir & "\About16.ico"))
            m_EldeVoCDAboutButton = oCmdDefs.AddButtonDefinition("About Copy Design Tool", "TorbeNoAbout", CommandTypesEnum.kShapeEditCmdType, g_addInClientID, "", "", ButtonSmallPicture, ButtonPicture, ButtonDisplayEnum.kAlwaysDisplayText)
            With m_EldeVoCDAboutButton.ProgressiveToolTip
                .Title = "Copy Design Tool"
                .Description = "Find your Copy Design Tool license status"
            End With
            m_fileEvents = g_inventorApplication.FileUIEvents

            ' If this is the initial install add your command button to the UI.
            If firstTime = True Then
                AddToUserInterface()
            End If
        End Sub

        ''' <summary>
        ''' Teardown runs in this order: definitions, controls found by internal name, panels,
        ''' listener, then references. All of it sits in one Try, so any failure shows the exception
        ''' text and skips the remaining steps.
        ''' </summary>
        Public Sub Deactivate() Implements Inventor.ApplicationAddInServer.Deactivate
            Try
                m_TorbeNoButton.Delete()
                m_TorbeNoButton = Nothing

                m_EldeVoCDAboutButton.Delete()
                m_EldeVoCDAboutButton = Nothing

                ' Only the Assemble tab panel is searched for the other tool's control, and
                ' finding it keeps both panels.
                Dim isPublishToolPresent As Boolean = False

                Dim oControl As CommandControl
                Dim oSlideoutControl As CommandControl

                If EldeVoAssemblepanel IsNot Nothing Then
                    For Each oControl In EldeVoAssemblepanel.CommandControls
                        If oControl.InternalName = "EldeVoPublishTool" Then isPublishToolPresent = True
                        If oControl.InternalName = "TorbeNoTool" Then
                            oControl.Delete()
                        End If
                    Next

                    For Each oSlideoutControl In EldeVoAssemblepanel.SlideoutControls
                        If oSlideoutControl.InternalName = "TorbeNoAbout" Then
                            oSlideoutControl.Delete()
                        End If
                    Next
                End If

                If EldeVoWeldpanel IsNot Nothing Then
                    For Each oControl In EldeVoWeldpanel.CommandControls
                        If oControl.InternalName = "TorbeNoTool" Then
                            oControl.Delete()
                        End If
                    Next

                    For Each oSlideoutControl In EldeVoWeldpanel.SlideoutControls
                        If oSlideoutControl.InternalName = "TorbeNoAbout" Then
                            oSlideoutControl.Delete()
                        End If
                    Next
                End If

                ' The panels are kept when a EldeVoPublishTool control was found, because that
                ' tool still uses them. Only the assembly panel is checked for it.
                If isPublishToolPresent = False Then
                    Try
                        ' If the panels were never created, or the first delete throws, the empty
                        ' Catch swallows it and the weld panel delete is skipped too.
                        EldeVoAssemblepanel.Delete()
                        EldeVoWeldpanel.Delete()
                    Catch ex As Exception

                    End Try
                End If
                ' The pipe listener is stopped: the flag is cleared and a connection releases its wait.
                _keepListening = False
                Try
                    ' The listener blocks in WaitForConnection, so a short-lived client connection
                    ' is what lets it see the cleared flag and leave its loop. The 200 ms timeout
                    ' and the empty Catch make a missing listener harmless here.
                    Using pipeClient As New NamedPipeClientStream(".", "EldeVoCopyPipe", PipeDirection.Out)
                        pipeClient.Connect(200)
                    End Using
                Catch
                End Try
                m_uiEvents = Nothing
                g_inventorApplication = Nothing
                ' Collecting and waiting for finalizers after the references are dropped lets the
                ' runtime wrappers release their COM objects before Inventor unloads the add-in.
                GC.Collect()
                GC.WaitForPendingFinalizers()
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "Copy Design Tool")
            End Try
        End Sub

        ReadOnly Property Automation() As Object Implements ApplicationAddInServer.Automation
            Get
                ' No automation object is exposed, so other add-ins get Nothing from this
                ' property.
                Return Nothing
            End Get

        End Property

        'This method is not used by this class but must be implemented because
        ' it is part of the ApplicationAddInServer interface.  You'll often use
        ' this method to enable one AddIn to call the functionality of another
        ' AddIn. Inventor will call this method (with automation data) passing in
        ' a commandID that you specify in your user interface definition through
        ' the UserInterfaceManager's ControlDefinitions.  All commandIDs that you
        ' specify must be GUIDs or they will conflict with other AddIn's commandIDs
        ' such as command button clicks.
        Public Sub ExecuteCommand(ByVal commandID As Integer) Implements ApplicationAddInServer.ExecuteCommand

        End Sub

#End Region

#Region "User interface definition"
        'The following region is where you define aspects of the user interface such as 
        ' the ribbon, toolbar, menus etc.

        Private Sub AddToUserInterface()
            ' This runs on the first activation and on every ribbon reset, so the license check
            ' and the AssemblyResolve registration repeat each time.
            Dim oUserInterfaceMgr As UserInterfaceManager
            oUserInterfaceMgr = g_inventorApplication.UserInterfaceManager

            If IO.File.Exists(EldeVoActivationExist) Then
                Dim checkActivate As Boolean
                Try
                    ' ItemById throws when no add-in with this id is installed. The empty Catch
                    ' then leaves checkActivate False, and the resolve handler path is taken.
                    checkActivate = g_inventorApplication.ApplicationAddIns.ItemById("{3AD251E3-02DD-4B8C-8882-86C97C80E00C}").Activated
                Catch ex As Exception

                End Try
                ' When that add-in is active, Newtonsoft.Json is loaded eagerly from this folder.
                ' Otherwise MyResolveEventHandler supplies it only when the runtime fails to find
                ' it.
                If checkActivate Then
                    Reflection.Assembly.LoadFrom(IO.Path.Combine(AssemblyFolder, "Newtonsoft.Json.dll"))
                Else
                    AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf MyResolveEventHandler
                End If
                Try
                    ' A license failure only shows a message. The ribbon is still built, and
                    ' CDTlic keeps its current value.
                    LoadLicense()
                Catch ex As Exception
                    MessageBox.Show("Unable to load license", "Copy Design Tool")
                End Try

            End If
            Dim RibbonsCol As Ribbons = oUserInterfaceMgr.Ribbons
            Dim TabAssemble As RibbonTab = RibbonsCol("Assembly").RibbonTabs("id_TabAssemble")

            ' Looking up a panel by internal name throws when it is absent, and the Catch then
            ' creates it. A panel that already exists, for instance one left by another tool, is
            ' reused instead.
            Try
                EldeVoAssemblepanel = TabAssemble.RibbonPanels("RibbonUIEldeVoPanel")
            Catch ex As Exception
                EldeVoAssemblepanel = TabAssemble.RibbonPanels.Add("EldeVo", "RibbonUIEldeVoPanel", g_addInClientID, "id_PanelP_ShowPanels", True)
            End Try
            Dim TabWeld As RibbonTab = RibbonsCol("Assembly").RibbonTabs("id_TabWeld")

            Try
                EldeVoWeldpanel = TabWeld.RibbonPanels("RibbonUIEldeVoPanel")
            Catch ex As Exception
                EldeVoWeldpanel = TabWeld.RibbonPanels.Add("EldeVo", "RibbonUIEldeVoPanel", g_addInClientID, "id_PanelP_ShowPanels", True)
            End Try

            ' The copy button becomes a large visible command, and About goes into the panel's
            ' slideout. The same definitions serve both panels.
            EldeVoAssemblepanel.CommandControls.AddButton(m_TorbeNoButton, True, True,, False)
            EldeVoAssemblepanel.SlideoutControls.AddButton(m_EldeVoCDAboutButton, False, True,, False)

            EldeVoWeldpanel.CommandControls.AddButton(m_TorbeNoButton, True, True,, False)
            EldeVoWeldpanel.SlideoutControls.AddButton(m_EldeVoCDAboutButton, False, True,, False)
        End Sub

        Private Sub m_uiEvents_OnResetRibbonInterface(Context As NameValueMap) Handles m_uiEvents.OnResetRibbonInterface

            ' A ribbon reset re-runs the full setup, which puts the panels and buttons back and
            ' also loads the license again.
            AddToUserInterface()

        End Sub

        ''' <summary>
        ''' The handler runs these checks in sequence, and any of them can end it early: Apprentice
        ''' Server, migration state, the rename request, and saving. Only after all of them pass is
        ''' the listener ensured and CopyDesign.exe started with the project data.
        ''' </summary>
        Private Sub m_TorbeNoButton_OnExecute(Context As NameValueMap) Handles m_TorbeNoButton.OnExecute
            If g_inventorApplication.SoftwareVersion.Major > 29 Then
                ' The first four characters of the display version name the Apprentice Server
                ' folder. For example, "2025.1" gives SV "2025" and the folder "...Apprentice
                ' Server 2025\Bin".
                Dim SV As String = g_inventorApplication.SoftwareVersion.DisplayVersion.Substring(0, 4)
                Dim regSvrPath As String = "C:\Program Files\Autodesk\Inventor Apprentice Server " & g_inventorApplication.SoftwareVersion.DisplayVersion.Substring(0, 4) & "\Bin\ApprenticeRegSvr.exe"
                If IO.File.Exists(regSvrPath) = False Then
                    ' Clicking OK opens the download page and abandons the copy. Clicking Cancel
                    ' falls through, and the copy goes ahead without Apprentice Server.
                    If MessageBox.Show("Apprentice Server " & SV & " is not installed" & vbCrLf & "Click OK to visit the downloadpage.", "Copy Design Tool", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK Then
                        Dim psi As New ProcessStartInfo("https://vendor.example/download-trial/") With {
                            .UseShellExecute = True
                        }
                        Process.Start(psi)
                        Exit Sub
                    End If
                Else
                    registerApprentice(SV, regSvrPath)
                End If
            End If

            Dim originalFullFileName As String = g_inventorApplication.ActiveEditDocument.FullFileName
            ' When the document being edited in place has no file on disk, the top-level active
            ' document's path is used instead.
            If Not IO.File.Exists(originalFullFileName) Then
                originalFullFileName = g_inventorApplication.ActiveDocument.FullFileName
            End If
            openNewCopy = Nothing
            Dim cCDesktopPath As String = Nothing
            Dim cCPath As String = Nothing
            Dim dpPath As String = Nothing
            Dim cCAccessOption As ContentCenterAccessOptionEnum = Nothing
            Try
                ' GetAccessOption fills both ByRef arguments. If it throws, cCPath stays Nothing
                ' and is sent as "<EMPTY>".
                g_inventorApplication.ContentCenterOptions.GetAccessOption(cCAccessOption, cCDesktopPath)
                cCPath = cCDesktopPath
            Catch ex As Exception

            End Try
            Dim dpm As DesignProjectManager = g_inventorApplication.DesignProjectManager
            Dim proj As DesignProject = dpm.ActiveDesignProject

            Dim wSpacePath As String = proj.WorkspacePath
            dpPath = proj.FullFileName
            Dim prjName As String = proj.Name
            Dim prjCCPath As String = proj.ContentCenterPath
            Dim ddPath As String = proj.DesignDataPath
            Dim libPath As String = ""
            ' Library paths are written as "name;path" lines to a temp file, and only that file's
            ' path is passed on. With no library paths, libPath stays "" and becomes "<EMPTY>".
            If proj.LibraryPaths.Count > 0 Then
                Dim libDataList As List(Of String) = New List(Of String)
                For Each libDataPath As ProjectPath In proj.LibraryPaths
                    libDataList.Add(libDataPath.Name & ";" & libDataPath.Path)
                Next
                libPath = WriteToTempFile(libDataList)
            End If
            Dim workGroupPath As String = ""
            If proj.WorkgroupPaths.Count > 0 Then
                Dim workGroupList As List(Of String) = New List(Of String)
                Dim i As Integer
                ' WorkgroupPaths is indexed from 1 to Count, like other Inventor collections.
                For i = 1 To proj.WorkgroupPaths.Count
                    workGroupList.Add(proj.WorkgroupPaths.Item(i).Name & ";" & proj.WorkgroupPaths.Item(i).Path)
                Next
                workGroupPath = WriteToTempFile(workGroupList)
            End If

            Dim needsMigration As String = "0"
            ' Migration states 0 to 2 go out as text. State 3 ends the handler before anything is
            ' saved, and any other value leaves "0".
            Select Case MigratedFiles()
                Case 0
                    needsMigration = "0"
                Case 1
                    needsMigration = "1"
                Case 2
                    needsMigration = "2"
                Case 3
                    Exit Sub
            End Select
            ' SuppressedFiles depends on the migration object that MigratedFiles just created. A
            ' positive count only triggers a warning, and the copy still goes ahead.
            Dim suppressed As Integer = SuppressedFiles()
            If suppressed > 0 Then
                MessageBox.Show(suppressed & " suppressed documents found!" & vbCrLf & "Unsupress to make a good copy.", "Copy Design Tool", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' The previous SilentOperation value is restored on both exits below: after the rename
            ' branch and after the save.
            Dim silent As Boolean = g_inventorApplication.SilentOperation
            g_inventorApplication.SilentOperation = True
            Dim renameNodes As Boolean = False
            Try
                ' A missing property set, a missing "RenameBrowserNodes" property, or a value that
                ' cannot convert to Boolean all throw here and leave renameNodes False.
                renameNodes = g_inventorApplication.ActiveEditDocument.PropertySets.Item("D5CDD505-2E9C-101B-9397-08002B2CF9AE").Item("RenameBrowserNodes").Value
            Catch ex As Exception

            End Try

            If renameNodes Then
                ' Answering Yes renames the nodes, deletes the marker property and ends without
                ' copying. Answering No continues with the copy.
                If MessageBox.Show("Rename Browser Nodes?", "Eldevo Copy Design Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    RenameBrowserNodes()
                    Try
                        g_inventorApplication.ActiveEditDocument.PropertySets.Item("D5CDD505-2E9C-101B-9397-08002B2CF9AE").Item("RenameBrowserNodes").Delete()
                    Catch ex As Exception

                    End Try
                    g_inventorApplication.SilentOperation = silent
                    Exit Sub
                End If
            End If
            Try
                ' Add throws when the set exists (an earlier copy); the save still follows.
                g_inventorApplication.ActiveEditDocument.PropertySets.Add("CDT History")
            Catch ex As Exception

            End Try
            Try
                ' Saving writes the in-memory state to disk before the path is handed to the tool.
                g_inventorApplication.ActiveEditDocument.Save()
            Catch ex As Exception

            End Try
            g_inventorApplication.SilentOperation = silent

            ' The listener is started only once. Later clicks reuse it until an EXIT request or
            ' Deactivate clears the flag.
            If _keepListening = False Then
                _keepListening = True
                ' Task.Run moves the blocking pipe loop onto a thread-pool thread so Inventor's UI
                ' thread is not held.
                _listenerTask = Task.Run(Sub() StartListening())
            End If

            Dim checkVault As Boolean
            Try
                ' If no add-in with this id is installed, ItemById throws, checkVault stays False,
                ' and the project type argument stays 0.
                checkVault = g_inventorApplication.ApplicationAddIns.ItemById("{48B682BC-42E6-4953-84C5-3D253B52E77B}").Activated
            Catch ex As Exception

            End Try
            Dim ProjectTypeAsInt As Integer = 0
            ' ProjectTypeAsInt is 0 unless the add-in is active, the major version is above 25 and
            ' the project is in Vault mode. In that case findVaultVersion supplies 1, 2 or 4.
            If checkVault = True And iVersion > 25 Then
                Dim ProjType As DesignProjectTypeEnum = dpm.ActiveDesignProject.ProjectType
                If ProjType = DesignProjectTypeEnum.kVaultMode Then ProjectTypeAsInt = findVaultVersion()
            End If

            ' These thirteen values are positional, so their order is the contract with
            ' CopyDesign.exe. Inserting or reordering an entry shifts every value after it.
            Dim argList() As String = {originalFullFileName,
                                        needsMigration,
                                        CDTlic.ToString(),
                                        dpPath,
                                        prjCCPath,
                                        cCPath,
                                        ignoreList,
                                        wSpacePath,
                                        ddPath,
                                        libPath,
                                        prjName,
                                        workGroupPath,
                                        ProjectTypeAsInt.ToString()}


            Dim proc As New Process()
            proc.StartInfo.FileName = EldeVoDesignCopyPath
            proc.StartInfo.UseShellExecute = False
            proc.EnableRaisingEvents = True
            ' Each value is quoted by MakeArg and the quoted values are joined with single spaces.
            ' For example, {"a", ""} becomes "a" "<EMPTY>".
            proc.StartInfo.Arguments = String.Join(" ", argList.Select(AddressOf MakeArg))
            AddHandler proc.Exited, AddressOf Proc_Exited
            ' The process is started without waiting. Because EnableRaisingEvents is set,
            ' Proc_Exited fires later on a worker thread.
            proc.Start()

        End Sub

        Private Sub m_EldeVoCDAboutButton_OnExecute(Context As NameValueMap) Handles m_EldeVoCDAboutButton.OnExecute
            If gi_EldevoAbout Is Nothing Then
                Dim myCode As String = "EldevoConnect.clsConnections"
                ' The helper assembly is loaded from its bytes, so the DLL file is not locked.
                ' Every byte load yields a separate assembly, which is why the instance is cached
                ' in gi_EldevoAbout.
                Dim assembly = Reflection.Assembly.Load(IO.File.ReadAllBytes(EldeVoActivationExist))
                Dim [myClass] As Type = assembly.GetType(myCode)
                gi_EldevoAbout = Activator.CreateInstance([myClass])
            End If

            gi_EldevoAbout.Version = strVersion
            gi_EldevoAbout.App = "Copy Design Tool"
            gi_EldevoAbout.Assypath = AssemblyFolder
            gi_EldevoAbout.CommonAppPath = commonDir

            ' The properties above are set through late binding, and StartActivation is then
            ' invoked by reflection with no arguments.
            gi_EldevoAbout.GetType.GetMethod("StartActivation").Invoke(gi_EldevoAbout, Nothing)
        End Sub

        Private Sub m_TorbeNoButton_OnHelp(Context As NameValueMap, ByRef HandlingCode As HandlingCodeEnum) Handles m_TorbeNoButton.OnHelp
            ' The help web page opens in the default browser, and the event is reported as not
            ' handled.
            Dim psi As New ProcessStartInfo("https://vendor.example") With {
                .UseShellExecute = True
            }
            Process.Start(psi)
            HandlingCode = HandlingCodeEnum.kEventNotHandled

        End Sub

        Private Sub m_EldeVoCDAboutButton_OnHelp(Context As NameValueMap, ByRef HandlingCode As HandlingCodeEnum) Handles m_EldeVoCDAboutButton.OnHelp
            Dim psi As New ProcessStartInfo("https://vendor.example") With {
                .UseShellExecute = True
            }
            Process.Start(psi)
            HandlingCode = HandlingCodeEnum.kEventNotHandled
        End Sub

        Function MigratedFiles() As Integer
            If gi_EldeVoMigration Is Nothing Then
                ' The MigrationManager instance is created once and cached. Each call rebinds it
                ' to the current application and common folder before CheckMigration runs.
                Dim assembly = Reflection.Assembly.Load(IO.File.ReadAllBytes(EldeVoMigrationPath))
                gi_EldeVoMigration = assembly.CreateInstance("MatPropMigration.MigrationManager")
            End If

            gi_EldeVoMigration.IV = g_inventorApplication
            gi_EldeVoMigration.CommonFilesPath = commonDir
            Dim migrationState As Integer = gi_EldeVoMigration.CheckMigration
            ' The ignore list is read after CheckMigration, so it reflects that run and not an
            ' earlier one.
            ignoreList = gi_EldeVoMigration.ignoreList
            Return migrationState

        End Function

        Function SuppressedFiles() As Integer
            If gi_EldeVoMigration Is Nothing Then
                ' In an Integer function, Return Nothing yields 0. Without a migration object, no
                ' suppressed documents are reported.
                Return Nothing
            End If
            Return gi_EldeVoMigration.CheckSuppressing
        End Function

        Sub RenameBrowserNodes()
            If gi_BrowserNodes Is Nothing Then
                Dim assembly = Reflection.Assembly.Load(IO.File.ReadAllBytes(EldeVoMigrationPath))
                ' The browser-node helper is a separate cached instance from the same migration
                ' assembly.
                gi_BrowserNodes = assembly.CreateInstance("MatPropMigration.BrowserNodes")
            End If
            gi_BrowserNodes.IV = g_inventorApplication
            gi_BrowserNodes.RenameBrowserNodes()

        End Sub
        Function WriteToTempFile(ByVal Data As List(Of String)) As String
            ' GetTempFileName creates an empty file with a unique name. The lines are appended to
            ' it, and the file stays on disk for the external tool to read.
            Dim TempFileName As String = IO.Path.GetTempFileName
            Dim tempFileStream As New FileStream(TempFileName, FileMode.Append, FileAccess.Write)
            Dim tempFileWriter As New StreamWriter(tempFileStream)
            tempFileStream.Seek(0, SeekOrigin.End)
            For Each line As String In Data
                tempFileWriter.WriteLine(line)
            Next
            tempFileWriter.Flush()
            ' Closing the writer also closes the underlying FileStream, which releases the file
            ' before its path is returned.
            tempFileWriter.Close()
            Return TempFileName
        End Function


        ''' <summary>
        ''' A new SecurityManager is created on each call. A True from CheckDate sets CDTlic, and a
        ''' False leaves it as it was.
        ''' </summary>
        Sub LoadLicense()
            Dim myCode As String = "EldevoConnect.SecurityManager"
            Dim assembly = Reflection.Assembly.Load(IO.File.ReadAllBytes(EldeVoActivationExist))

            Dim cD = assembly.CreateInstance(myCode)

            cD.InventorVersion = strVersion
            cD.App = "Copy Design Tool"
            cD.AppPath = AssemblyFolder
            cD.CommonAppPath = commonDir
            If cD.CheckDate() Then
                CDTlic = True
            End If
        End Sub

        Public Function MyResolveEventHandler(ByVal sender As Object,
        ByVal args As ResolveEventArgs) As [Assembly]
            Dim dllName As String = IO.Path.Combine(AssemblyFolder, "Newtonsoft.Json.dll")
            ' My solution for missing Newtonsoft
            If args.Name.Contains("Newtonsoft") Then
                Return Assembly.LoadFrom(dllName)
            End If

            Return Nothing
        End Function

        Public Function registerApprentice(ByVal SV As String, ByVal regSvrPath As String)
            ' The default value under InprocServer32 is the file path registered for this CLSID.
            ' If the key is absent, no registration is offered.
            Dim prodKey As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\{C343ED84-A129-11d3-B799-0060B0F159EF}\InprocServer32")

            If prodKey IsNot Nothing Then
                ' Registration is offered only when the registered path lies outside the
                ' Apprentice Server install folder. The "runas" verb requests elevation for the
                ' "/install" run.
                If Not (prodKey.GetValue(Nothing).ToString().StartsWith("C:\Program Files\Autodesk\Inventor Apprentice Server")) Then
                    If MessageBox.Show("Apprentice Server " & SV & " is not registered" & vbCrLf & "Click YES to register.", "Copy Design Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                        Dim proc As Process = Process.Start(New ProcessStartInfo() With {
                          .FileName = regSvrPath,
                          .Arguments = "/install",
                          .Verb = "runas"})
                        If proc IsNot Nothing Then proc.WaitForExit()
                        ' A non-zero exit code from the registration tool shows a failure message,
                        ' and the button the user picks there is not used.
                        If proc.ExitCode <> 0 Then
                            MessageBox.Show("Registering has failed!" & vbCrLf & "Contact support@vendor.example for help.", "Copy Design Tool", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
                        End If
                    End If
                End If
                prodKey.Close()
            End If
        End Function

        Function LoadBitmapNoLock(fullPath As String) As Bitmap
            Dim bytesFromFile() As Byte = IO.File.ReadAllBytes(fullPath)
            ' Image.FromStream needs its stream for the image's whole lifetime. Copying it into a
            ' new Bitmap lets the stream and the source image be disposed here.
            Using ms As New MemoryStream(bytesFromFile),
                  img As Image = Image.FromStream(ms)
                Return New Bitmap(img)
            End Using
        End Function

        Private Sub Proc_Exited(ByVal sender As Object, ByVal e As EventArgs)
            Dim proc As Process = CType(sender, Process)
            ' This handler runs on a worker thread when CopyDesign.exe exits. Only exit code 1
            ' produces a message.
            Select Case proc.ExitCode
                Case 1
                    MsgBox("Error in string")
                Case Else
            End Select
        End Sub

        ''' <summary>
        ''' Each pass of the loop serves exactly one connection: it creates one pipe instance for
        ''' the current user, waits, reads one line, writes one reply and disposes everything. The
        ''' recognised commands are EXIT, GET_SCHEMES and GET_NUMBERS.
        ''' </summary>
        Private Sub StartListening()
            While _keepListening
                Using server = New NamedPipeServerStream("EldeVoCopyPipe", PipeDirection.InOut, 1, PipeTransmissionMode.Message, PipeOptions.Asynchronous Or PipeOptions.CurrentUserOnly)

                    Try
                        server.WaitForConnection()

                    Catch
                        ' A failed wait does not stop the listener. The loop disposes this
                        ' instance and creates a new one.
                        Continue While
                    End Try

                    ' The wake-up connection from Deactivate arrives with the flag already
                    ' cleared, so the loop exits without reading anything.
                    If Not _keepListening Then Exit While

                    Using reader = New StreamReader(server)
                        Using writer = New StreamWriter(server)
                            writer.AutoFlush = True

                            Dim line As String = reader.ReadLine()

                            ' An empty line, or a client that closes without writing, skips to the
                            ' next connection once the readers are disposed.
                            If String.IsNullOrWhiteSpace(line) Then Continue While

                            Select Case True
                                Case line.StartsWith("EXIT", StringComparison.OrdinalIgnoreCase)
                                    openNewCopy = line
                                    ' CLOSE is sent before the new file is opened. For example,
                                    ' "EXITC:\new\top.iam" opens "C:\new\top.iam", while a bare
                                    ' "EXIT" opens nothing.
                                    writer.WriteLine("CLOSE")
                                    If line.Length > 4 Then
                                        Dim newFile As String = line.Substring(4)
                                        If IO.File.Exists(newFile) Then
                                            g_inventorApplication.Documents.Open(newFile)
                                        End If
                                    End If
                                    ' Clearing the flag (here or in Deactivate) lets the next Copy
                                    ' Design click start a new listener.
                                    _keepListening = False
                                    Exit While
                                Case line.Equals("GET_SCHEMES", StringComparison.OrdinalIgnoreCase)
                                    writer.WriteLine(getNumberingSchemes())
                                Case line.StartsWith("GET_NUMBERS", StringComparison.OrdinalIgnoreCase)
                                    ' The expected format is "GET_NUMBERS;scheme;count;argument".
                                    ' For example, "GET_NUMBERS;Default;3;X" calls
                                    ' getNumbers("Default", 3, "X").
                                    Dim splittedLine As String() = line.Split(";"c)
                                    Dim requestedCount As Integer
                                    If splittedLine.Length < 4 OrElse Not Integer.TryParse(splittedLine(2), requestedCount) Then
                                        ' When there are fewer than four fields or the count is
                                        ' not numeric, writing a Nothing string sends an empty
                                        ' line as the reply.
                                        writer.WriteLine(CType(Nothing, String))
                                    Else
                                        writer.WriteLine(getNumbers(splittedLine(1), requestedCount, splittedLine(3)))
                                    End If
                                Case Else
                                    ' Any other request gets this fixed reply, so the client can
                                    ' tell that the command was not recognised.
                                    writer.WriteLine("ONBEKEND_COMMAND")
                            End Select
                        End Using
                    End Using
                End Using
            End While
        End Sub

        ''' <summary>
        ''' The result becomes the last CopyDesign.exe argument: 2 when the helper returns True, 1
        ''' when it returns False, and 4 when it throws.
        ''' </summary>
        Function findVaultVersion() As Integer
            Try
                If VaultManager.Helpers.VaultVersion() Then
                    Return 2
                Else
                    Return 1
                End If
            Catch ex As Exception
                Return 4
            End Try
        End Function

        Function getNumberingSchemes() As String
            Try
                ' On failure this returns Nothing, and the pipe client then receives an empty
                ' line.
                Return VaultManager.Helpers.NumberingSchemes()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Function getNumbers(ByVal Scheme As String, ByVal Count As Integer, ByVal SchemeArg As String) As String
            Try
                ' Failures are returned as Nothing, so a numbering error reaches the pipe client
                ' as an empty reply rather than an exception.
                Return VaultManager.Helpers.NumberGenerator(Scheme, Count, SchemeArg)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Function MakeArg(ByVal value As String) As String
            ' An empty or Nothing value becomes "<EMPTY>", because an empty string would otherwise
            ' leave no visible argument and could shift the positional values after it.
            If String.IsNullOrEmpty(value) Then value = "<EMPTY>"
            ' A trailing backslash is doubled so it does not escape the closing quote under
            ' Windows command-line parsing. For example, C:\Work\ becomes "C:\Work\\", which the
            ' receiving program reads back as C:\Work\.
            If value.EndsWith("\") Then
                value += "\"
            End If
            Return String.Format("""{0}""", value)
        End Function

#End Region

    End Class

End Namespace
