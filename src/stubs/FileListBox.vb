' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.FileListBox (the VB6 compatibility library,
' which can't be had here): a ListBox that lists the names of the files in Path that match Pattern
' (several patterns may be given, split by ";").
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6
    Public Class FileListBox
        Inherits Global.System.Windows.Forms.ListBox
        Private mPath As String = Global.System.IO.Directory.GetCurrentDirectory
        Private mPattern As String = "*.*"

        Public Sub New()
            Sorted = True
        End Sub

        Public Property Path As String
            Get
                Return mPath
            End Get
            Set(ByVal Value As String)
                mPath = Value : ListFiles()
            End Set
        End Property

        Public Property Pattern As String
            Get
                Return mPattern
            End Get
            Set(ByVal Value As String)
                mPattern = Value : ListFiles()
            End Set
        End Property

        ''' <summary>Reads the folder again; a missing folder throws, as in VB6, and keeps the old list.</summary>
        Private Sub ListFiles()
            Dim Names As New List(Of String)
            For Each P As String In mPattern.Split(";"c)
                For Each F As String In Global.System.IO.Directory.GetFiles(mPath, P.Trim)
                    If Not Names.Contains(Global.System.IO.Path.GetFileName(F)) Then Names.Add(Global.System.IO.Path.GetFileName(F))
                Next
            Next
            Items.Clear()
            Items.AddRange(Names.ToArray)
        End Sub
    End Class
End Namespace
