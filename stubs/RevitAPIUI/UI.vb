' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Autodesk.Revit.UI: external commands and applications, the UI application and document, and the ribbon.
' The ribbon only keeps what was added, so that the host can list it. The constructors of
' UIControlledApplication and ExternalCommandData, and the setter of ActiveUIDocument, are for the host
' program that plays Revit's part.

Imports Autodesk.Revit.DB
Imports System.Windows.Media

Namespace Autodesk.Revit.UI

    Public Enum Result
        Succeeded = 0
        Cancelled = 1
        Failed = -1
    End Enum

    Public Interface IExternalCommand
        Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result
    End Interface

    Public Interface IExternalApplication
        Function OnStartup(application As UIControlledApplication) As Result
        Function OnShutdown(application As UIControlledApplication) As Result
    End Interface

    Public Class UIDocument
        Private ReadOnly _document As Document

        Public Sub New(document As Document)
            _document = document
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return _document
            End Get
        End Property
    End Class

    Public Class UIApplication
        Private ReadOnly _application As ApplicationServices.Application

        Public Sub New(application As ApplicationServices.Application)
            _application = application
        End Sub

        Public ReadOnly Property Application As ApplicationServices.Application
            Get
                Return _application
            End Get
        End Property

        Public Property ActiveUIDocument As UIDocument
    End Class

    Public Class ExternalCommandData
        Private ReadOnly _application As UIApplication

        Public Sub New(application As UIApplication)
            _application = application
        End Sub

        Public ReadOnly Property Application As UIApplication
            Get
                Return _application
            End Get
        End Property
    End Class

    Public Class UIControlledApplication
        Private ReadOnly _panels As New List(Of RibbonPanel)

        Public Sub New()
        End Sub

        Public Function CreateRibbonPanel(panelName As String) As RibbonPanel
            If String.IsNullOrEmpty(panelName) OrElse _panels.Any(Function(x) x.Name = panelName) Then Throw New ArgumentException("The panel name is empty or already used: " & panelName)
            Dim p As New RibbonPanel(panelName)
            _panels.Add(p)
            Return p
        End Function

        Public Function GetRibbonPanels() As List(Of RibbonPanel)
            Return _panels.ToList()
        End Function
    End Class

    Public MustInherit Class RibbonItemData
        Friend ReadOnly Name, Text As String

        Friend Sub New(name As String, text As String)
            If String.IsNullOrEmpty(name) Then Throw New ArgumentException("The item needs a name.")
            Me.Name = name : Me.Text = text
        End Sub
    End Class

    Public MustInherit Class ButtonData
        Inherits RibbonItemData

        Friend Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub
    End Class

    Public Class PushButtonData
        Inherits ButtonData

        Public Sub New(name As String, text As String, assemblyName As String, className As String)
            MyBase.New(name, text)
            Me.AssemblyName = assemblyName : Me.ClassName = className
        End Sub

        Public ReadOnly Property AssemblyName As String
        Public ReadOnly Property ClassName As String
    End Class

    Public Class SplitButtonData
        Inherits RibbonItemData

        Public Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub
    End Class

    Public MustInherit Class RibbonItem
        Private ReadOnly _name, _text As String

        Friend Sub New(data As RibbonItemData)
            _name = data.Name : _text = data.Text
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' ItemText has no setter here, unlike Revit, where RibbonItem.ItemText can be changed
        ''' after the item is added.
        ''' </summary>
        Public ReadOnly Property ItemText As String
            Get
                Return _text
            End Get
        End Property

        Public Property ToolTip As String
        Public Property LongDescription As String
    End Class

    Public MustInherit Class RibbonButton
        Inherits RibbonItem

        Friend Sub New(data As RibbonItemData)
            MyBase.New(data)
        End Sub

        Public Property LargeImage As ImageSource
    End Class

    Public Class PushButton
        Inherits RibbonButton

        Friend Sub New(data As PushButtonData)
            MyBase.New(data)
            AssemblyName = data.AssemblyName : ClassName = data.ClassName
        End Sub

        Public ReadOnly Property AssemblyName As String
        Public ReadOnly Property ClassName As String
    End Class

    Public Class PulldownButton
        Inherits RibbonButton
        Private ReadOnly _buttons As New List(Of PushButton)
        Friend SeparatorCount As Integer

        Friend Sub New(data As RibbonItemData)
            MyBase.New(data)
        End Sub

        Public Function AddPushButton(buttonData As PushButtonData) As PushButton
            If _buttons.Any(Function(x) x.Name = buttonData.Name) Then Throw New ArgumentException("The button name is already used: " & buttonData.Name)
            Dim b As New PushButton(buttonData)
            _buttons.Add(b)
            Return b
        End Function

        Public Sub AddSeparator()
            SeparatorCount += 1
        End Sub

        Public Function GetItems() As IList(Of PushButton)
            Return _buttons.ToList()
        End Function
    End Class

    Public Class SplitButton
        Inherits PulldownButton

        Friend Sub New(data As SplitButtonData)
            MyBase.New(data)
        End Sub

        Public Property IsSynchronizedWithCurrentItem As Boolean = True
    End Class

    Public Class RibbonPanel
        Private ReadOnly _name As String
        Private ReadOnly _items As New List(Of RibbonItem)
        Friend SeparatorCount As Integer

        Friend Sub New(name As String)
            _name = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public Function AddItem(itemData As RibbonItemData) As RibbonItem
            If _items.Any(Function(i) i.Name = itemData.Name) Then Throw New ArgumentException("The item name is already used: " & itemData.Name)
            Dim item As RibbonItem
            If TypeOf itemData Is SplitButtonData Then
                item = New SplitButton(DirectCast(itemData, SplitButtonData))
            ElseIf TypeOf itemData Is PushButtonData Then
                item = New PushButton(DirectCast(itemData, PushButtonData))
            Else
                ' Only split button and push button data are accepted here. Revit's AddItem also
                ' takes pulldown button, combo box, text box and radio button group data.
                Throw New ArgumentException("Unsupported ribbon item.")
            End If
            _items.Add(item)
            Return item
        End Function

        Public Sub AddSeparator()
            SeparatorCount += 1
        End Sub

        Public Function GetItems() As IList(Of RibbonItem)
            Return _items.ToList()
        End Function
    End Class

End Namespace
