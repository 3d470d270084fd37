' Collects files matching FileFilter under a folder, optionally including subfolders; each Search
' clears earlier matches and sets the recursion flag that SearchDirectory reads.
Imports System.IO

Public Class FileSearcher
   Private _Matches As New ArrayList
   Public ReadOnly Property Matches() As ArrayList
      Get
         Return _Matches
      End Get
   End Property
   Public Property FileFilter As String
   Private _Recursive As Boolean
   Public Sub New(ByVal fileFilter As String)
      Me.FileFilter = fileFilter
   End Sub
    Public Sub Search(ByVal startingPath As String, ByVal recursive As Boolean)
        Me.Matches.Clear()
        Me._Recursive = recursive
        Me.SearchDirectory(New DirectoryInfo(startingPath))
    End Sub
   Private Sub SearchDirectory(ByVal dir As DirectoryInfo)
	   ' A folder's own files are added before its subfolders are visited.
	   For Each subsysfile As FileInfo In dir.GetFiles(FileFilter)
       _Matches.Add(subsysfile)
     Next
     If _Recursive = True Then
		   For Each subdir As DirectoryInfo In dir.GetDirectories
			   ' A subfolder that denies access is skipped, and the search continues with its
			   ' siblings.
			   Try
				   Me.SearchDirectory(subdir)
			   Catch ex As UnauthorizedAccessException
			   End Try
     Next
      End If
  End Sub
  
End Class
