' Stand-in for the ComponentOne C1DockingTab / C1DockingTabPage controls, which no registry here
' serves: a TabControl whose pages can hide and show their tabs.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    Public Enum TabStyleEnum
        Classic
        Rounded
        Sloping
        Office2003
        Office2007
        Office2010
    End Enum

    Public Enum VisualStyle
        Custom
        System
        Office2007Blue
        Office2007Black
        Office2010Blue
        Office2010Black
    End Enum

    Public Class C1DockingTab
        Inherits TabControl
        Implements ISupportInitialize

        ' Every page ever added, hidden ones too, in the order they were added.
        Private mPages As New List(Of C1DockingTabPage)

        Public Property TabsSpacing As Integer
        Public Property TabStyle As TabStyleEnum
        Public Property VisualStyleBase As VisualStyle

        Public Shadows ReadOnly Property TabPages(ByVal index As Integer) As C1DockingTabPage
            Get
                Return mPages(index)
            End Get
        End Property

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim p As C1DockingTabPage = TryCast(e.Control, C1DockingTabPage)
            If p IsNot Nothing AndAlso Not mPages.Contains(p) Then mPages.Add(p) : p.Owner = Me
        End Sub

        ' A hidden page leaves the tab strip; shown again it goes back after the visible pages
        ' that come before it.
        Friend Sub ShowPage(ByVal p As C1DockingTabPage, ByVal show As Boolean)
            Dim n As Integer = 0
            For Each q As C1DockingTabPage In mPages
                If q Is p Then Exit For
                If q.TabVisible Then n += 1
            Next
            If Not show Then
                MyBase.TabPages.Remove(p)
            ElseIf Not MyBase.TabPages.Contains(p) Then
                MyBase.TabPages.Insert(n, p)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1DockingTabPage
        Inherits TabPage

        Friend Owner As C1DockingTab
        Private mVisible As Boolean = True

        Public Property CaptionText As String

        Public Property TabVisible() As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
                If Owner IsNot Nothing Then Owner.ShowPage(Me, value)
            End Set
        End Property
    End Class
End Namespace
