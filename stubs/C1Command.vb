' Stand-in for ComponentOne's C1DockingTab: a TabControl whose pages can hide their tab while every
' page keeps its index in TabPages.
Namespace C1.Win.C1Command
    Public Class C1DockingTab
        Inherits TabControl

        Private ReadOnly mAll As New List(Of C1DockingTabPage)

        ' All pages in the order they were added, shown or not.
        Public Shadows ReadOnly Property TabPages As List(Of C1DockingTabPage)
            Get
                Return mAll
            End Get
        End Property

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim pg = TryCast(e.Control, C1DockingTabPage)
            If pg IsNot Nothing AndAlso Not mAll.Contains(pg) Then
                mAll.Add(pg)
                pg.Owner = Me
            End If
        End Sub

        ' A hidden page leaves the TabControl; shown again, it goes back after the shown pages before it.
        Friend Sub ShowPage(ByVal pg As C1DockingTabPage, ByVal show As Boolean)
            If Not show Then
                MyBase.TabPages.Remove(pg)
            ElseIf Not MyBase.TabPages.Contains(pg) Then
                MyBase.TabPages.Insert(mAll.Take(mAll.IndexOf(pg)).Count(Function(x) x.TabVisible), pg)
            End If
        End Sub
    End Class

    Public Class C1DockingTabPage
        Inherits TabPage

        Friend Owner As C1DockingTab
        Private mVisible As Boolean = True

        Public Property TabVisible As Boolean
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
