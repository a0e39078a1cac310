' Stand-in for Microsoft's VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6),
' which no registry serves and Mono lacks. It holds only the folder box, the file box and the
' list-row helper that MainForm and its designer use.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>
    ''' Lists the subfolders of Path and ".." for its parent. Double-clicking an entry opens it.
    ''' </summary>
    Public Class DirListBox
        Inherits System.Windows.Forms.ListBox

        Public Event Change As EventHandler
        Private folder As String = IO.Directory.GetCurrentDirectory()

        Public Sub New()
            ReadFolder()
        End Sub

        ''' <summary>
        ''' Setting Path re-reads the list and raises Change.
        ''' </summary>
        Public Property Path As String
            Get
                Return folder
            End Get
            Set(ByVal value As String)
                folder = IO.Path.GetFullPath(value)
                ReadFolder()
                RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub ReadFolder()
            Dim subfolders As String() = IO.Directory.GetDirectories(folder)
            Array.Sort(subfolders)
            Items.Clear()
            If IO.Directory.GetParent(folder) IsNot Nothing Then Items.Add("..")
            For Each subfolder As String In subfolders
                Items.Add(IO.Path.GetFileName(subfolder))
            Next
        End Sub

        Public Overrides Sub Refresh()
            ReadFolder()
            MyBase.Refresh()
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            If SelectedIndex >= 0 Then Path = IO.Path.Combine(folder, CStr(SelectedItem))
        End Sub
    End Class

    ''' <summary>
    ''' Lists the bare names of the files in Path that match any part of Pattern, sorted.
    ''' </summary>
    Public Class FileListBox
        Inherits System.Windows.Forms.ListBox

        Private folder As String = IO.Directory.GetCurrentDirectory()
        Private patterns As String = "*.*"

        Public Sub New()
            ReadFolder()
        End Sub

        Public Property Path As String
            Get
                Return folder
            End Get
            Set(ByVal value As String)
                folder = IO.Path.GetFullPath(value)
                ReadFolder()
            End Set
        End Property

        ''' <summary>
        ''' Parts are split at ";" and their spaces ignored. Matching ignores case, as on Windows.
        ''' </summary>
        Public Property Pattern As String
            Get
                Return patterns
            End Get
            Set(ByVal value As String)
                patterns = value
                ReadFolder()
            End Set
        End Property

        ''' <summary>
        ''' The selected row's name, or "" when no row is selected.
        ''' </summary>
        Public ReadOnly Property FileName As String
            Get
                If SelectedIndex < 0 Then Return ""
                Return CStr(SelectedItem)
            End Get
        End Property

        Private Sub ReadFolder()
            Dim parts As String() = LCase(patterns.Replace(" ", "")).Split(";"c)
            Dim names As New List(Of String)
            For Each file As String In IO.Directory.GetFiles(folder)
                Dim name As String = IO.Path.GetFileName(file)
                If parts.Any(Function(part) LCase(name) Like part) Then names.Add(name)
            Next
            names.Sort(StringComparer.OrdinalIgnoreCase)
            Items.Clear()
            Items.AddRange(names.ToArray())
        End Sub

        Public Overrides Sub Refresh()
            ReadFolder()
            MyBase.Refresh()
        End Sub
    End Class

    Public Module Support
        ''' <summary>
        ''' The text of row Index of a list or combo box, or "" for an index past the last row.
        ''' </summary>
        Public Function GetItemString(ByVal ListControl As Object, ByVal Index As Integer) As String
            If Index >= ListControl.Items.Count Then Return ""
            Return ListControl.GetItemText(ListControl.Items(Index))
        End Function
    End Module

End Namespace
