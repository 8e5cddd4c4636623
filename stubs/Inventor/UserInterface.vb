' CAD host stand-in (namespace Inventor): the host's user interface as add-ins see it: ribbons, tabs,
' panels, controls, button definitions and their events. The host (an example or a test) clicks a
' button with ButtonDefinition.Execute() and asks for its help with Help(); UserInterfaceManager.
' ResetRibbon() removes the add-ins' panels and raises OnResetRibbonInterface.
Namespace Inventor

    Public Enum CommandTypesEnum
        kShapeEditCmdType = 1
        kNonShapeEditCmdType = 4
    End Enum

    Public Enum ButtonDisplayEnum
        kAlwaysDisplayText = 1
        kDisplayTextInLearningMode = 3
    End Enum

    Public Enum HandlingCodeEnum
        kEventNotHandled = 1
        kEventHandled = 2
    End Enum

    ''' <summary>
    ''' This class is empty in this stub, unlike Inventor's NameValueMap, which holds named values
    ''' and has Add, Item and Count, so handlers always receive a map with nothing in it.
    ''' </summary>
    Public Class NameValueMap
    End Class

    Public Class UserInterfaceEvents

        Public Event OnResetRibbonInterface(Context As NameValueMap)

        Friend Sub RaiseReset()
            RaiseEvent OnResetRibbonInterface(New NameValueMap())
        End Sub

    End Class

    Public Class UserInterfaceManager

        Private ReadOnly _events As New UserInterfaceEvents()
        Private ReadOnly _ribbons As New Ribbons()

        Public ReadOnly Property UserInterfaceEvents As UserInterfaceEvents
            Get
                Return _events
            End Get
        End Property

        Public ReadOnly Property Ribbons As Ribbons
            Get
                Return _ribbons
            End Get
        End Property

        ''' <summary>Host side: resets the ribbons (panels added by add-ins are removed) and raises OnResetRibbonInterface.</summary>
        Public Sub ResetRibbon()
            _ribbons.RemoveAddInPanels()
            _events.RaiseReset()
        End Sub

    End Class

    Public Class Ribbons

        Private ReadOnly _list As New List(Of Ribbon)

        Friend Sub New()
            ' In this stub only these four ribbons exist, each with just the listed tabs.
            ' Inventor's ribbons hold many more tabs, so a lookup of any other tab name fails here
            ' even where Inventor would find it.
            _list.Add(New Ribbon("ZeroDoc", {"id_TabTools"}))
            _list.Add(New Ribbon("Part", {"id_TabModel", "id_TabTools"}))
            _list.Add(New Ribbon("Assembly", {"id_TabAssemble", "id_TabWeld", "id_TabTools"}))
            _list.Add(New Ribbon("Drawing", {"id_TabPlaceViews", "id_TabTools"}))
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Ribbon
            Get
                ' This stub reads the index only as an internal name, so a number is looked up as
                ' the text of that number. Inventor's Item also accepts a 1-based integer index.
                Return Named(_list, CStr(Index), Function(r) r.InternalName, "ribbon")
            End Get
        End Property

        Friend Sub RemoveAddInPanels()
            For Each r As Ribbon In _list
                For Each t As RibbonTab In r.RibbonTabs
                    t.RibbonPanels.RemoveAddInPanels()
                Next
            Next
        End Sub

    End Class

    Public Class Ribbon

        Private ReadOnly _name As String
        Private ReadOnly _tabs As New RibbonTabs()

        Friend Sub New(name As String, tabs As String())
            _name = name
            For Each t As String In tabs
                _tabs.List.Add(New RibbonTab(t))
            Next
        End Sub

        Public ReadOnly Property InternalName As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property RibbonTabs As RibbonTabs
            Get
                Return _tabs
            End Get
        End Property

    End Class

    Public Class RibbonTabs
        Inherits HostCollection(Of RibbonTab)

        Default Public ReadOnly Property Item(Index As Object) As RibbonTab
            Get
                ' As in Ribbons.Item, this stub matches the index only against internal names,
                ' where Inventor also takes a 1-based number.
                Return Named(List, CStr(Index), Function(t) t.InternalName, "ribbon tab")
            End Get
        End Property

    End Class

    Public Class RibbonTab

        Private ReadOnly _name As String
        Private ReadOnly _panels As New RibbonPanels()

        Friend Sub New(name As String)
            _name = name
        End Sub

        Public ReadOnly Property InternalName As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property RibbonPanels As RibbonPanels
            Get
                Return _panels
            End Get
        End Property

    End Class

    Public Class RibbonPanels
        Inherits HostCollection(Of RibbonPanel)

        ''' <summary>The panel with this internal name; an absent panel is refused.</summary>
        Default Public ReadOnly Property Item(Index As Object) As RibbonPanel
            Get
                ' This stub looks the panel up only by its internal name, where Inventor also
                ' takes a 1-based number.
                Return Named(List, CStr(Index), Function(p) p.InternalName, "ribbon panel")
            End Get
        End Property

        Public Function Add(DisplayName As String, InternalName As String, ClientId As String, Optional TargetPanelInternalName As String = "", Optional InsertBeforeTargetPanel As Boolean = False) As RibbonPanel
            If List.Exists(Function(p) p.InternalName = InternalName) Then Throw New ArgumentException("The panel " & InternalName & " exists.")
            Dim panel As New RibbonPanel(Me, DisplayName, InternalName, ClientId)
            Insert(panel, Function(p) p.InternalName, TargetPanelInternalName, InsertBeforeTargetPanel)
            Return panel
        End Function

        Friend Sub RemoveAddInPanels()
            List.RemoveAll(Function(p) p.ClientId <> "")
        End Sub

    End Class

    Public Class RibbonPanel

        Private ReadOnly _parent As RibbonPanels
        Private ReadOnly _displayName As String
        Private ReadOnly _internalName As String
        Friend ReadOnly ClientId As String
        Private ReadOnly _controls As New CommandControls()
        Private ReadOnly _slideout As New CommandControls()

        Friend Sub New(parent As RibbonPanels, displayName As String, internalName As String, clientId As String)
            _parent = parent
            _displayName = displayName
            _internalName = internalName
            Me.ClientId = If(clientId, "")
        End Sub

        Public ReadOnly Property DisplayName As String
            Get
                Return _displayName
            End Get
        End Property

        Public ReadOnly Property InternalName As String
            Get
                Return _internalName
            End Get
        End Property

        Public ReadOnly Property CommandControls As CommandControls
            Get
                Return _controls
            End Get
        End Property

        Public ReadOnly Property SlideoutControls As CommandControls
            Get
                Return _slideout
            End Get
        End Property

        ''' <summary>Removes the panel; a panel that still holds controls is refused.</summary>
        Public Sub Delete()
            If _controls.Count > 0 OrElse _slideout.Count > 0 Then Throw New InvalidOperationException("The panel " & _internalName & " still holds controls.")
            _parent.List.Remove(Me)
        End Sub

    End Class

    Public Class CommandControls
        Inherits HostCollection(Of CommandControl)

        Public Function AddButton(ButtonDefinition As ButtonDefinition, Optional UseLargeIcon As Boolean = False, Optional ShowText As Boolean = True, Optional TargetControlInternalName As String = "", Optional InsertBeforeTargetControl As Boolean = False) As CommandControl
            ' This stub ignores UseLargeIcon and ShowText, unlike Inventor, where they set the
            ' control's icon size and whether its text is shown.
            Dim control As New CommandControl(Me, ButtonDefinition)
            Insert(control, Function(c) c.InternalName, TargetControlInternalName, InsertBeforeTargetControl)
            ButtonDefinition.Controls.Add(control)
            Return control
        End Function

    End Class

    Public Class CommandControl

        Private ReadOnly _parent As CommandControls
        Private ReadOnly _definition As ButtonDefinition

        Friend Sub New(parent As CommandControls, definition As ButtonDefinition)
            _parent = parent
            _definition = definition
        End Sub

        Public ReadOnly Property InternalName As String
            Get
                Return _definition.InternalName
            End Get
        End Property

        Public Sub Delete()
            _parent.List.Remove(Me)
            _definition.Controls.Remove(Me)
        End Sub

    End Class

    Public Class CommandManager

        Private ReadOnly _definitions As New ControlDefinitions()

        Public ReadOnly Property ControlDefinitions As ControlDefinitions
            Get
                Return _definitions
            End Get
        End Property

    End Class

    Public Class ControlDefinitions
        Inherits HostCollection(Of ButtonDefinition)

        ''' <summary>The definition with this internal name (host side: to click its button), or at a 1-based index.</summary>
        Default Public ReadOnly Property Item(Index As Object) As ButtonDefinition
            Get
                If TypeOf Index Is String Then Return Named(List, CStr(Index), Function(d) d.InternalName, "control definition")
                Return List(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Defines a button; an internal name in use is refused.</summary>
        Public Function AddButtonDefinition(DisplayName As String, InternalName As String, Classification As CommandTypesEnum, Optional ClientId As Object = Nothing, Optional DescriptionText As String = "", Optional ToolTipText As String = "", Optional StandardIcon As Object = Nothing, Optional LargeIcon As Object = Nothing, Optional ButtonDisplay As ButtonDisplayEnum = ButtonDisplayEnum.kDisplayTextInLearningMode) As ButtonDefinition
            If List.Exists(Function(d) d.InternalName = InternalName) Then Throw New ArgumentException("The control definition " & InternalName & " exists.")
            ' This stub keeps only the internal name. It drops the display name, classification,
            ' client id, description, tooltip text, icons and display style, unlike Inventor,
            ' which stores them on the button definition.
            Dim definition As New ButtonDefinition(Me, InternalName)
            List.Add(definition)
            Return definition
        End Function

    End Class

    Public Class ProgressiveToolTip
        Public Property Title As String
        Public Property Description As String
        Public Property ExpandedDescription As String
        ''' <summary>A picture or the path of an image file.</summary>
        Public Property Image As Object
        Public Property IsProgressive As Boolean
    End Class

    Public Class ButtonDefinition

        Public Event OnExecute(Context As NameValueMap)
        Public Event OnHelp(Context As NameValueMap, ByRef HandlingCode As HandlingCodeEnum)

        Private ReadOnly _parent As ControlDefinitions
        Private ReadOnly _internalName As String
        Private ReadOnly _progressiveToolTip As New ProgressiveToolTip()
        Friend ReadOnly Controls As New List(Of CommandControl)

        Friend Sub New(parent As ControlDefinitions, internalName As String)
            _parent = parent
            _internalName = internalName
        End Sub

        Public ReadOnly Property InternalName As String
            Get
                Return _internalName
            End Get
        End Property

        Public ReadOnly Property ProgressiveToolTip As ProgressiveToolTip
            Get
                Return _progressiveToolTip
            End Get
        End Property

        ''' <summary>Removes the definition and every control showing it.</summary>
        Public Sub Delete()
            For Each c As CommandControl In New List(Of CommandControl)(Controls)
                c.Delete()
            Next
            _parent.List.Remove(Me)
        End Sub

        ''' <summary>Host side: the user clicks the button.</summary>
        Public Sub Execute()
            RaiseEvent OnExecute(New NameValueMap())
        End Sub

        ''' <summary>Host side: the user asks for the button's help; returns what the handler answered.</summary>
        Public Function Help() As HandlingCodeEnum
            Dim code As HandlingCodeEnum = HandlingCodeEnum.kEventNotHandled
            RaiseEvent OnHelp(New NameValueMap(), code)
            Return code
        End Function

    End Class

End Namespace
