' Stand-in for the Inventor API (Inventor is not available here): ribbons, commands, interaction events, views.
Namespace Inventor
    Public Class UserInterfaceManager
        Public ReadOnly Property Ribbons As New Ribbons
        Public ReadOnly Property Environments As New Environments
    End Class

    Public Class Environments
        Inherits ObjectList(Of Environment)
        Friend Sub New()
            For Each n As String In {"PMxPartEnvironment", "DLxDrawingEnvironment"}
                Items.Add(New Environment With {.InternalName = n})
            Next
        End Sub
        Friend Overrides Function KeyOf(x As Environment) As String
            Return x.InternalName
        End Function
    End Class

    Public Class Environment
        Public Property InternalName As String
        Public Property AdditionalVisibleRibbonTabs As String() = New String() {}
    End Class

    Public Class Ribbons
        Inherits ObjectList(Of Ribbon)
        Friend Sub New()
            For Each n As String In {"ZeroDoc", "Part", "Assembly", "Drawing"}
                Items.Add(New Ribbon With {.InternalName = n})
            Next
        End Sub
        Friend Overrides Function KeyOf(x As Ribbon) As String
            Return x.InternalName
        End Function
    End Class

    Public Class Ribbon
        Public Property InternalName As String
        Public ReadOnly Property RibbonTabs As New RibbonTabs
    End Class

    Public Class RibbonTabs
        Inherits ObjectList(Of RibbonTab)
        ''' <summary>
        ''' TargetTabInternalName, InsertBeforeTargetTab and Contextual are ignored, so the new tab
        ''' always goes last; Inventor places it relative to the target tab.
        ''' </summary>
        Public Function Add(DisplayName As String, InternalName As String, ClientId As String, Optional TargetTabInternalName As String = "", Optional InsertBeforeTargetTab As Boolean = False, Optional Contextual As Boolean = False) As RibbonTab
            If Item(InternalName) IsNot Nothing Then Throw New ArgumentException("Ribbon tab exists: " & InternalName)
            Dim t As New RibbonTab(Me) With {.DisplayName = DisplayName, .InternalName = InternalName, .ClientId = ClientId}
            Items.Add(t)
            Return t
        End Function
        Friend Overrides Function KeyOf(x As RibbonTab) As String
            Return x.InternalName
        End Function
    End Class

    Public Class RibbonTab
        Private ReadOnly owner As RibbonTabs
        Public Property DisplayName As String
        Public Property InternalName As String
        Public Property ClientId As String
        Public Property Visible As Boolean = True
        Public Property Active As Boolean
        Public ReadOnly Property RibbonPanels As New RibbonPanels
        Friend Sub New(owner As RibbonTabs)
            Me.owner = owner
        End Sub
        Public Sub Delete()
            owner.Items.Remove(Me)
        End Sub
    End Class

    Public Class RibbonPanels
        Inherits ObjectList(Of RibbonPanel)
        ''' <summary>
        ''' TargetPanelInternalName and InsertBeforeTargetPanel are ignored, so the panel always
        ''' goes last; Inventor places it relative to the target panel.
        ''' </summary>
        Public Function Add(DisplayName As String, InternalName As String, ClientId As String, Optional TargetPanelInternalName As String = "", Optional InsertBeforeTargetPanel As Boolean = False) As RibbonPanel
            If Item(InternalName) IsNot Nothing Then Throw New ArgumentException("Ribbon panel exists: " & InternalName)
            Dim p As New RibbonPanel With {.DisplayName = DisplayName, .InternalName = InternalName, .ClientId = ClientId}
            Items.Add(p)
            Return p
        End Function
        Friend Overrides Function KeyOf(x As RibbonPanel) As String
            Return x.InternalName
        End Function
    End Class

    Public Class RibbonPanel
        Public Property DisplayName As String
        Public Property InternalName As String
        Public Property ClientId As String
        Public ReadOnly Property CommandControls As New CommandControls
    End Class

    Public Class CommandControls
        Inherits ObjectList(Of CommandControl)
        ' An empty target name appends the control.
        Public Function AddButton(ButtonDefinition As ButtonDefinition, Optional UseLargeIcon As Boolean = False, Optional ShowText As Boolean = True, Optional TargetControlInternalName As String = "", Optional InsertBeforeTargetControl As Boolean = False) As CommandControl
            ' UseLargeIcon and ShowText are ignored in this stub; in Inventor they set the icon
            ' size and whether the text shows.
            Return Insert(New CommandControl With {.ControlType = CommandControlTypeEnum.kButtonControl, .ControlDefinition = ButtonDefinition}, TargetControlInternalName, InsertBeforeTargetControl)
        End Function
        ' The popup keeps its own copy of the definitions, since the caller clears and refills the collection.
        Public Function AddPopup(ButtonDefinition As ButtonDefinition, ButtonDefinitions As ObjectCollection, Optional UseLargeIcon As Boolean = False, Optional ShowText As Boolean = True, Optional TargetControlInternalName As String = "", Optional InsertBeforeTargetControl As Boolean = False) As CommandControl
            Dim c As New CommandControl With {.ControlType = CommandControlTypeEnum.kPopupControl, .ControlDefinition = ButtonDefinition}
            For Each d As ButtonDefinition In ButtonDefinitions
                c.ChildDefinitions.Add(d)
            Next
            Return Insert(c, TargetControlInternalName, InsertBeforeTargetControl)
        End Function
        Private Function Insert(c As CommandControl, target As String, before As Boolean) As CommandControl
            Dim i As Integer = Items.FindIndex(Function(x) x.InternalName = target)
            If String.IsNullOrEmpty(target) OrElse i < 0 Then
                Items.Add(c)
            Else
                Items.Insert(If(before, i, i + 1), c)
            End If
            Return c
        End Function
        Friend Overrides Function KeyOf(x As CommandControl) As String
            Return x.InternalName
        End Function
    End Class

    Public Class CommandControl
        Public Property ControlType As CommandControlTypeEnum
        Public Property ControlDefinition As ButtonDefinition
        Public ReadOnly Property ChildDefinitions As New List(Of ButtonDefinition)
        Public ReadOnly Property InternalName As String
            Get
                Return If(ControlDefinition Is Nothing, "", ControlDefinition.InternalName)
            End Get
        End Property
    End Class

    Public Class CommandManager
        Private ReadOnly app As Application
        Public ReadOnly Property ControlDefinitions As New ControlDefinitions
        ' The InteractionEvents last started and not yet stopped.
        Public Property ActiveInteraction As InteractionEvents
        Friend Sub New(app As Application)
            Me.app = app
        End Sub
        Public Function CreateInteractionEvents() As InteractionEvents
            Return New InteractionEvents(app)
        End Function
    End Class

    Public Class ControlDefinitions
        Inherits ObjectList(Of ButtonDefinition)
        Public Function AddButtonDefinition(DisplayName As String, InternalName As String, Classification As CommandTypesEnum, Optional ClientId As Object = Nothing, Optional DescriptionText As String = "", Optional ToolTipText As String = "", Optional StandardIcon As Object = Nothing, Optional LargeIcon As Object = Nothing, Optional ButtonDisplay As ButtonDisplayEnum = ButtonDisplayEnum.kDisplayTextInLearningMode) As ButtonDefinition
            If Item(InternalName) IsNot Nothing Then Throw New ArgumentException("Control definition exists: " & InternalName)
            Dim b As New ButtonDefinition With {.DisplayName = DisplayName, .InternalName = InternalName, .ClientId = CStr(ClientId), .DescriptionText = DescriptionText,
                .ToolTipText = ToolTipText, .StandardIcon = StandardIcon, .LargeIcon = LargeIcon, .ButtonDisplay = ButtonDisplay}
            Items.Add(b)
            Return b
        End Function
        Friend Overrides Function KeyOf(x As ButtonDefinition) As String
            Return x.InternalName
        End Function
    End Class

    Public Class ButtonDefinition
        Public Property DisplayName As String
        Public Property InternalName As String
        Public Property ClientId As String
        Public Property DescriptionText As String
        Public Property ToolTipText As String
        Public Property StandardIcon As Object
        Public Property LargeIcon As Object
        Public Property ButtonDisplay As ButtonDisplayEnum
        Public Property Pressed As Boolean
        Public Property Enabled As Boolean = True
        Public Event OnExecute(Context As NameValueMap)
        ' What a click on the button does.
        Public Sub Execute()
            RaiseEvent OnExecute(New NameValueMap)
        End Sub
    End Class

    Public Class InteractionEvents
        Private ReadOnly app As Application
        Public ReadOnly Property MouseEvents As MouseEvents
        Public Property InteractionDisabled As Boolean
        Friend Sub New(app As Application)
            Me.app = app
            MouseEvents = New MouseEvents(app)
        End Sub
        Public Sub Start()
            app.CommandManager.ActiveInteraction = Me
        End Sub
        Public Sub [Stop]()
            If app.CommandManager.ActiveInteraction Is Me Then app.CommandManager.ActiveInteraction = Nothing
        End Sub
    End Class

    Public Class MouseEvents
        Private ReadOnly app As Application
        Public Event OnMouseClick(Button As MouseButtonEnum, ShiftKeys As ShiftStateEnum, ModelPosition As Point, ViewPosition As Point2d, View As View)
        Friend Sub New(app As Application)
            Me.app = app
        End Sub
        ' A left click at (x, y) of the active view.
        Public Sub Click(x As Double, y As Double)
            RaiseEvent OnMouseClick(MouseButtonEnum.kLeftMouseButton, ShiftStateEnum.kNoShiftState, app.TransientGeometry.CreatePoint(x, y, 0), app.TransientGeometry.CreatePoint2d(x, y), app.ActiveView)
        End Sub
    End Class

    Public Class View
        Public ReadOnly Property Camera As New Camera
        Public Property FitCount As Integer
        ''' <summary>
        ''' Only counts the calls and ignores EnableTransition; Inventor zooms the view to fit the
        ''' model.
        ''' </summary>
        Public Sub Fit(Optional EnableTransition As Boolean = True)
            FitCount += 1
        End Sub
        ''' <summary>
        ''' Empty in this stub; Inventor redraws the view.
        ''' </summary>
        Public Sub Update()
        End Sub
    End Class

    Public Class Camera
        Public Property ViewOrientationType As ViewOrientationTypeEnum
        Public Property Applied As Boolean
        ''' <summary>
        ''' Only records the call; Inventor applies the camera's settings to its view.
        ''' </summary>
        Public Sub Apply()
            Applied = True
        End Sub
    End Class
End Namespace
