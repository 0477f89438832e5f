' Stand-in for GH_IO.Serialization (GH_IWriter, GH_IReader, GH_Archive, GH_Chunk) of the Grasshopper SDK:
' an archive of named chunks holding typed items, written to and read from a plain text file.
Imports System.Globalization
Imports System.IO

Namespace GH_IO.Serialization
  Public Interface GH_IWriter
    Sub SetInt32(item_name As String, item_value As Integer)
    Sub SetDouble(item_name As String, item_value As Double)
    Sub SetBoolean(item_name As String, item_value As Boolean)
    Sub SetString(item_name As String, item_value As String)
    Function CreateChunk(chunk_name As String) As GH_IWriter
    Function CreateChunk(chunk_name As String, chunk_index As Integer) As GH_IWriter
  End Interface

  Public Interface GH_IReader
    Function ItemExists(item_name As String) As Boolean
    Function GetInt32(item_name As String) As Integer
    Function GetDouble(item_name As String) As Double
    Function GetBoolean(item_name As String) As Boolean
    Function GetString(item_name As String) As String
    Function TryGetInt32(item_name As String, ByRef item_value As Integer) As Boolean
    Function TryGetDouble(item_name As String, ByRef item_value As Double) As Boolean
    Function TryGetBoolean(item_name As String, ByRef item_value As Boolean) As Boolean
    Function TryGetString(item_name As String, ByRef item_value As String) As Boolean
    Function ChunkExists(chunk_name As String) As Boolean
    Function ChunkExists(chunk_name As String, chunk_index As Integer) As Boolean
    Function FindChunk(chunk_name As String) As GH_IReader
    Function FindChunk(chunk_name As String, chunk_index As Integer) As GH_IReader
  End Interface

  ''' <summary>A named chunk: typed items (kept as invariant text) and child chunks.</summary>
  Public Class GH_Chunk
    Implements GH_IWriter, GH_IReader

    Private ReadOnly m_items As New Dictionary(Of String, String)
    Private ReadOnly m_chunks As New Dictionary(Of String, GH_Chunk)

    Public Sub New(name As String)
      Me.Name = name
    End Sub
    Public ReadOnly Property Name As String

    Private Shared Function Key(name As String, index As Integer) As String
      Return If(index < 0, name, name & "[" & index & "]")
    End Function
    Private Sub SetItem(name As String, value As String)
      m_items(name) = value
    End Sub

    Public Sub SetInt32(item_name As String, item_value As Integer) Implements GH_IWriter.SetInt32
      SetItem(item_name, item_value.ToString(CultureInfo.InvariantCulture))
    End Sub
    Public Sub SetDouble(item_name As String, item_value As Double) Implements GH_IWriter.SetDouble
      SetItem(item_name, item_value.ToString("R", CultureInfo.InvariantCulture))
    End Sub
    Public Sub SetBoolean(item_name As String, item_value As Boolean) Implements GH_IWriter.SetBoolean
      SetItem(item_name, item_value.ToString())
    End Sub
    Public Sub SetString(item_name As String, item_value As String) Implements GH_IWriter.SetString
      SetItem(item_name, item_value)
    End Sub
    Public Function CreateChunk(chunk_name As String) As GH_IWriter Implements GH_IWriter.CreateChunk
      Return CreateChunk(chunk_name, -1)
    End Function
    Public Function CreateChunk(chunk_name As String, chunk_index As Integer) As GH_IWriter Implements GH_IWriter.CreateChunk
      Dim c As New GH_Chunk(Key(chunk_name, chunk_index))
      m_chunks(c.Name) = c
      Return c
    End Function

    Public Function ItemExists(item_name As String) As Boolean Implements GH_IReader.ItemExists
      Return m_items.ContainsKey(item_name)
    End Function
    Private Function GetItem(item_name As String) As String
      If Not m_items.ContainsKey(item_name) Then Throw New KeyNotFoundException("Item '" & item_name & "' does not exist in chunk '" & Name & "'")
      Return m_items(item_name)
    End Function
    Public Function GetInt32(item_name As String) As Integer Implements GH_IReader.GetInt32
      Return Integer.Parse(GetItem(item_name), CultureInfo.InvariantCulture)
    End Function
    Public Function GetDouble(item_name As String) As Double Implements GH_IReader.GetDouble
      Return Double.Parse(GetItem(item_name), CultureInfo.InvariantCulture)
    End Function
    Public Function GetBoolean(item_name As String) As Boolean Implements GH_IReader.GetBoolean
      Return Boolean.Parse(GetItem(item_name))
    End Function
    Public Function GetString(item_name As String) As String Implements GH_IReader.GetString
      Return GetItem(item_name)
    End Function
    Public Function TryGetInt32(item_name As String, ByRef item_value As Integer) As Boolean Implements GH_IReader.TryGetInt32
      If Not ItemExists(item_name) Then Return False
      item_value = GetInt32(item_name) : Return True
    End Function
    Public Function TryGetDouble(item_name As String, ByRef item_value As Double) As Boolean Implements GH_IReader.TryGetDouble
      If Not ItemExists(item_name) Then Return False
      item_value = GetDouble(item_name) : Return True
    End Function
    Public Function TryGetBoolean(item_name As String, ByRef item_value As Boolean) As Boolean Implements GH_IReader.TryGetBoolean
      If Not ItemExists(item_name) Then Return False
      item_value = GetBoolean(item_name) : Return True
    End Function
    Public Function TryGetString(item_name As String, ByRef item_value As String) As Boolean Implements GH_IReader.TryGetString
      If Not ItemExists(item_name) Then Return False
      item_value = GetString(item_name) : Return True
    End Function
    Public Function ChunkExists(chunk_name As String) As Boolean Implements GH_IReader.ChunkExists
      Return m_chunks.ContainsKey(chunk_name)
    End Function
    Public Function ChunkExists(chunk_name As String, chunk_index As Integer) As Boolean Implements GH_IReader.ChunkExists
      Return m_chunks.ContainsKey(Key(chunk_name, chunk_index))
    End Function
    Public Function FindChunk(chunk_name As String) As GH_IReader Implements GH_IReader.FindChunk
      Return FindChunk(chunk_name, -1)
    End Function
    Public Function FindChunk(chunk_name As String, chunk_index As Integer) As GH_IReader Implements GH_IReader.FindChunk
      Dim c As GH_Chunk = Nothing
      m_chunks.TryGetValue(Key(chunk_name, chunk_index), c)
      Return c
    End Function

    ''' <summary>One line per item ("item name=value") or chunk ("chunk name" ... "end"), names and values escaped.</summary>
    Friend Sub WriteTo(w As TextWriter, indent As String)
      For Each kv As KeyValuePair(Of String, String) In m_items
        w.WriteLine(indent & "item " & Uri.EscapeDataString(kv.Key) & " " & Uri.EscapeDataString(kv.Value))
      Next
      For Each c As GH_Chunk In m_chunks.Values
        w.WriteLine(indent & "chunk " & Uri.EscapeDataString(c.Name))
        c.WriteTo(w, indent & "  ")
        w.WriteLine(indent & "end")
      Next
    End Sub
    Friend Sub ReadFrom(r As TextReader)
      Do
        Dim line As String = r.ReadLine()
        If line Is Nothing Then Return
        Dim parts As String() = line.Trim().Split(" "c)
        Select Case parts(0)
          Case "item" : m_items(Uri.UnescapeDataString(parts(1))) = Uri.UnescapeDataString(If(parts.Length > 2, parts(2), ""))
          Case "chunk"
            Dim c As New GH_Chunk(Uri.UnescapeDataString(parts(1)))
            c.ReadFrom(r)
            m_chunks(c.Name) = c
          Case "end" : Return
        End Select
      Loop
    End Sub
  End Class

  ''' <summary>The root of an archive, with a file form.</summary>
  Public Class GH_Archive
    Public Sub New()
      RootNode = New GH_Chunk("Archive")
    End Sub
    Public ReadOnly Property RootNode As GH_Chunk
    Public Function GetRootNode() As GH_Chunk
      Return RootNode
    End Function
    ''' <summary>
    ''' The createBackup argument is ignored in this stub, and the file is this plain text, whereas
    ''' the SDK's archive saves in Grasshopper's own binary or XML file format.
    ''' </summary>
    Public Function WriteToFile(path As String, overwrite As Boolean, createBackup As Boolean) As Boolean
      If File.Exists(path) AndAlso Not overwrite Then Return False
      Using w As New StreamWriter(path)
        RootNode.WriteTo(w, "")
      End Using
      Return True
    End Function
    Public Function ReadFromFile(path As String) As Boolean
      If Not File.Exists(path) Then Return False
      Using r As New StreamReader(path)
        RootNode.ReadFrom(r)
      End Using
      Return True
    End Function
  End Class
End Namespace
