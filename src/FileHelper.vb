Imports System.IO

''' <summary>
''' Extention is passed to Directory.GetFiles as a search pattern such as "*.xml".
''' </summary>
Public Class FileHelper
   ''' <summary>
   ''' Recursive file search
   ''' </summary>
   ''' <param name="initial">Initial folder</param>
   ''' <returns>List of files</returns>
   Public Shared Function GetFilesRecursive(initial As String, Extention As String) As List(Of String)
      ' This list stores the results.
      Dim result As List(Of String) = New List(Of String)()

      ' This stack stores the directories to process.
      Dim stack As Stack(Of String) = New Stack(Of String)()

      ' Add the initial directory
      stack.Push(initial)

      ' Continue processing for each stacked directory
      Do While (stack.Count > 0)
         ' Get top directory string
         Dim dir As String = stack.Pop
         ' A folder that cannot be read, including the initial one, is skipped silently, so the
         ' result may be partial or empty.
         Try
            ' Add all immediate file paths
            result.AddRange(Directory.GetFiles(dir, Extention))

            ' Loop through all subdirectories and add them to the stack.
            Dim directoryName As String
            ' The stack pops the last-pushed folder first, so subfolders are processed in reverse
            ' order of listing.
            For Each directoryName In Directory.GetDirectories(dir)
               Console.Write(directoryName & vbCrLf)
               stack.Push(directoryName)
            Next

         Catch ex As Exception
         End Try
      Loop

      ' Return the list
      Return result
   End Function
   ''' <summary>
   ''' File search in the initial folder only
   ''' </summary>
   ''' <param name="initial">Initial folder</param>
   ''' <returns>List of files</returns>
   Public Shared Function GetListFiles(initial As String, Extention As String) As List(Of String)
      ' This list stores the results.
      Dim result As List(Of String) = New List(Of String)()

      ' This stack stores the directories to process.
      Dim stack As Stack(Of String) = New Stack(Of String)()

      ' Add the initial directory
      stack.Push(initial)

      ' Continue processing for each stacked directory
      Do While (stack.Count > 0)
         ' Get top directory string
         Dim dir As String = stack.Pop
         ' Only the initial folder is ever on the stack, so this loop runs once.
         Try
            ' Add all immediate file paths
            result.AddRange(Directory.GetFiles(dir, Extention))

         Catch ex As Exception
         End Try
      Loop

      ' Return the list
      Return result
   End Function
End Class
