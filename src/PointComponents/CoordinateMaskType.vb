' Wraps a CoordinateMask value as Grasshopper data so it can flow between parameters, be cast to
' and from other types and be saved in documents. CastFrom accepts a CoordinateMask, anything
' Grasshopper converts to an integer, or text naming axes, where the order of the letters x, y and
' z picks the mask. Write stores the value as an integer under "CMask", and Read accepts either
' that key or an older "Mask" key whose values are translated through CoordinateMaskLegacy. The
' value counts as valid only when its underlying number is non-zero.
Imports System.Drawing

Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Types
Imports Grasshopper.GUI
Imports Grasshopper.GUI.Canvas

Namespace PointComponents
Public Class CoordinateMaskType
    Inherits GH_Goo(Of CoordinateMask)

#Region " Constructors "
    ''' <summary>
    ''' Default ctor - leave value uninitialized.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Construct a new type with a specified value.
    ''' </summary>
    Public Sub New(value As CoordinateMask)
        Me.Value = value
    End Sub

    ''' <summary>
    ''' Construct from other.
    ''' </summary>
    Public Sub New(other As CoordinateMaskType)
        ' Copies the field directly; CoordinateMask is an enum, so the copy shares nothing with
        ' other.
        Me.m_value = other.m_value
    End Sub

#End Region

#Region " Duplication "

    ''' <summary>
    ''' Constructs a new copy of this class.
    ''' </summary>
    Public Overrides Function Duplicate() As IGH_Goo
        Return New CoordinateMaskType(Me)
    End Function

#End Region

#Region " Properties "

    Public Overrides ReadOnly Property IsValid As Boolean
        Get
            ' Zero-valued masks are invalid, and CastFrom's text branch returns this result as its
            ' success flag.
            Return (m_value <> 0)
        End Get
    End Property

    Public Overrides ReadOnly Property TypeDescription As String
        Get
            Return "A mask for point coordinates"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeName As String
        Get
            Return "Coordinate Mask"
        End Get
    End Property

#End Region

#Region " Casting "

    ''' <summary>
    ''' Create a text representation of this instance.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_value.ToString()
    End Function

    Public Overrides Function CastTo(Of Q)(ByRef target As Q) As Boolean
        ' Q = CoordinateMask, or Object, takes this branch; the value is boxed so DirectCast can
        ' target the generic type.
        If GetType(Q).IsAssignableFrom(GetType(CoordinateMask)) Then
            Dim ptr As Object = m_value
            target = DirectCast(ptr, Q)
            Return True

        ElseIf GetType(Q).IsAssignableFrom(GetType(Integer)) Then
            Dim ptr As Object = m_value
            target = DirectCast(ptr, Q)
            Return True
        End If

        Return False
    End Function
    Public Overrides Function CastFrom(source As Object) As Boolean
        If source Is Nothing Then Return False

        ' Conversion order matters: an exact enum first, then integer conversion, and text only if
        ' both fail.
        If TypeOf source Is CoordinateMask Then
            m_value = DirectCast(source, CoordinateMask)
            Return True
        End If

        Dim from_int As Integer = 4
        ' The converted integer becomes the mask value as it stands.
        If GH_Convert.ToInt32(source, from_int, GH_Conversion.Primary) Then
            Try
                m_value = CType(from_int, CoordinateMask)
                Return True
            Catch ex As Exception
            End Try
        End If

        '/* Old code, for backwards compatibility. */
        Dim from_str As String = Nothing
        If (GH_Convert.ToString_Primary(source, from_str)) Then
            m_value = CoordinateMask.Unset
            Dim xidx As Integer = -1, yidx As Integer = -1, zidx As Integer = -1

            ' Letters match case-insensitively and other characters are ignored; a repeated axis
            ' letter makes the whole cast fail, and each index records where its letter appears.
            For i As Integer = 0 To from_str.Length - 1
                If (from_str(i) = "x"c OrElse from_str(i) = "X"c) Then
                    If (xidx >= 0) Then Return False
                    xidx = i
                ElseIf (from_str(i) = "y"c OrElse from_str(i) = "Y"c) Then
                    If (yidx >= 0) Then Return False
                    yidx = i
                ElseIf (from_str(i) = "z"c OrElse from_str(i) = "Z"c) Then
                    If (zidx >= 0) Then Return False
                    zidx = i
                End If
            Next i

            ' The mask follows from which letters appeared and in what order. Example: "z, x"
            ' gives zidx 0, xidx 3 and no y, so the branch with x present, y absent and xidx >
            ' zidx yields ZX.
            If (xidx < 0) Then
                If (yidx < 0) Then
                    If (zidx < 0) Then
                        m_value = CoordinateMask.Unset
                    Else
                        m_value = CoordinateMask.Z
                    End If
                Else
                    If (zidx < 0) Then
                        m_value = CoordinateMask.Y
                    ElseIf (yidx < zidx) Then
                        m_value = CoordinateMask.YZ
                    Else
                        m_value = CoordinateMask.ZY
                    End If
                End If
            Else
                If (yidx < 0) Then
                    If (zidx < 0) Then
                        m_value = CoordinateMask.X
                    ElseIf (xidx < zidx) Then
                        m_value = CoordinateMask.XZ
                    Else
                        m_value = CoordinateMask.ZX
                    End If
                Else
                    If (zidx < 0) Then
                        If (xidx < yidx) Then
                            m_value = CoordinateMask.XY
                        Else
                            m_value = CoordinateMask.YX
                        End If
                    ElseIf (xidx < yidx AndAlso yidx < zidx) Then
                        m_value = CoordinateMask.XYZ
                    ElseIf (xidx < zidx AndAlso zidx < yidx) Then
                        m_value = CoordinateMask.XZY
                    ElseIf (yidx < xidx AndAlso xidx < zidx) Then
                        m_value = CoordinateMask.YXZ
                    ElseIf (yidx < zidx AndAlso zidx < xidx) Then
                        m_value = CoordinateMask.YZX
                    ElseIf (zidx < xidx AndAlso xidx < yidx) Then
                        m_value = CoordinateMask.ZXY
                    ElseIf (zidx < yidx AndAlso yidx < xidx) Then
                        m_value = CoordinateMask.ZYX
                    End If
                End If
            End If

            ' Text with none of the letters leaves Unset, and the result then depends on IsValid.
            Return IsValid
        End If

        Return False
    End Function

#End Region

#Region " IO "

    Public Overrides Function Write(writer As GH_IO.Serialization.GH_IWriter) As Boolean
        ' Stored as an integer under "CMask"; Read checks the older "Mask" key first.
        writer.SetInt32("CMask", CInt(m_value))
        Return True
    End Function

    Public Overrides Function Read(reader As GH_IO.Serialization.GH_IReader) As Boolean

        ' A "Mask" entry wins over "CMask" if both exist; legacy numbers not listed in the Select
        ' leave m_value unchanged.
        If reader.ItemExists("Mask") Then
            Dim tmpmask As Integer = 0
            reader.TryGetInt32("Mask", tmpmask)

            Select Case (tmpmask)
                Case CoordinateMaskLegacy.None
                    m_value = CoordinateMask.Unset
                Case CoordinateMaskLegacy.X
                    m_value = CoordinateMask.X
                Case CoordinateMaskLegacy.Y
                    m_value = CoordinateMask.Y
                Case CoordinateMaskLegacy.Z
                    m_value = CoordinateMask.Z
                Case CoordinateMaskLegacy.XY
                    m_value = CoordinateMask.XY
                Case CoordinateMaskLegacy.XZ
                    m_value = CoordinateMask.XZ
                Case CoordinateMaskLegacy.YZ
                    m_value = CoordinateMask.YZ
                Case CoordinateMaskLegacy.XYZ
                    m_value = CoordinateMask.XYZ
            End Select
            Return True
        End If

        ' When neither key exists, m_value keeps its current value and Read still returns True.
        If reader.ItemExists("CMask") Then
            Dim tmpmask As Integer = 0
            reader.TryGetInt32("CMask", tmpmask)

            m_value = CType(tmpmask, CoordinateMask)
        End If

        Return True
    End Function

#End Region

End Class
End Namespace
