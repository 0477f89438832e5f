' Stand-in for the preview side of the Grasshopper SDK: Grasshopper.Kernel.IGH_PreviewArgs, GH_PreviewArgs,
' GH_RenderArgs, Grasshopper.Instances, Grasshopper.GUI.Gradient (GH_Gradient, GH_Grip), Grasshopper.GUI
' (GH_DigitScroller, GH_MenuCustomControl) and Grasshopper.GUI.Base (GH_DigitAlign, GH_DigitScrollerEventArgs).
' The screen is not rebuilt: canvas redraws do nothing and the gradient editor opens no dialog.
Imports System.Windows.Forms
Imports Rhino.Display

Namespace Grasshopper.Kernel
  Public Interface IGH_PreviewArgs
    ReadOnly Property Display As DisplayPipeline
    ReadOnly Property Viewport As RhinoViewport
    ReadOnly Property WireColour As Color
    ReadOnly Property WireColour_Selected As Color
    ReadOnly Property DefaultCurveThickness As Integer
  End Interface

  ''' <summary>The arguments the host hands a component when it draws it in a viewport.</summary>
  Public Class GH_PreviewArgs
    Implements IGH_PreviewArgs
    Public Sub New(display As DisplayPipeline, viewport As RhinoViewport)
      Me.Display = display : Me.Viewport = viewport
    End Sub
    Public ReadOnly Property Display As DisplayPipeline Implements IGH_PreviewArgs.Display
    Public ReadOnly Property Viewport As RhinoViewport Implements IGH_PreviewArgs.Viewport
    Public ReadOnly Property WireColour As Color = Color.FromArgb(150, 0, 0) Implements IGH_PreviewArgs.WireColour
    Public ReadOnly Property WireColour_Selected As Color = Color.FromArgb(0, 150, 0) Implements IGH_PreviewArgs.WireColour_Selected
    Public ReadOnly Property DefaultCurveThickness As Integer = 2 Implements IGH_PreviewArgs.DefaultCurveThickness
  End Class

  Public Class GH_RenderArgs
  End Class
End Namespace

Namespace Grasshopper
  Public NotInheritable Class Instances
    ''' <summary>
    ''' This does nothing in this stub, while Grasshopper redraws its canvas.
    ''' </summary>
    Public Shared Sub RedrawAll()
    End Sub
    ''' <summary>
    ''' This does nothing in this stub, while Grasshopper invalidates its active canvas so that it
    ''' repaints.
    ''' </summary>
    Public Shared Sub InvalidateCanvas()
    End Sub
  End Class
End Namespace

Namespace Grasshopper.GUI.Gradient
  Public Class GH_Grip
    Public Sub New(parameter As Double, colour As Color)
      Me.Parameter = parameter : Me.ColourLeft = colour : Me.ColourRight = colour
    End Sub
    Public Property Parameter As Double
    Public Property ColourLeft As Color
    Public Property ColourRight As Color
  End Class

  ''' <summary>Colours at parameters, blended linearly between its grips.</summary>
  Public Class GH_Gradient
    Private ReadOnly m_grips As New List(Of GH_Grip)

    Public ReadOnly Property GripCount As Integer
      Get
        Return m_grips.Count
      End Get
    End Property
    Public Function AddGrip(t As Double, c As Color) As GH_Grip
      Dim g As New GH_Grip(t, c)
      m_grips.Add(g)
      m_grips.Sort(Function(a, b) a.Parameter.CompareTo(b.Parameter))
      Return g
    End Function
    Public Function ColourAt(t As Double) As Color
      If m_grips.Count = 0 Then Return Color.Black
      If t <= m_grips(0).Parameter Then Return m_grips(0).ColourLeft
      For i As Integer = 1 To m_grips.Count - 1
        Dim a As GH_Grip = m_grips(i - 1), b As GH_Grip = m_grips(i)
        If t <= b.Parameter Then
          Dim f As Double = If(b.Parameter = a.Parameter, 1, (t - a.Parameter) / (b.Parameter - a.Parameter))
          Dim c0 As Color = a.ColourRight, c1 As Color = b.ColourLeft
          Return Color.FromArgb(CInt(Math.Round(c0.A + (CInt(c1.A) - c0.A) * f)), CInt(Math.Round(c0.R + (CInt(c1.R) - c0.R) * f)),
                                CInt(Math.Round(c0.G + (CInt(c1.G) - c0.G) * f)), CInt(Math.Round(c0.B + (CInt(c1.B) - c0.B) * f)))
        End If
      Next
      Return m_grips(m_grips.Count - 1).ColourRight
    End Function
    ''' <summary>The editor is a dialog on the screen, which is not rebuilt: nothing opens and nothing changes.</summary>
    Public Function DisplayGradientEditor() As Boolean
      Return False
    End Function
    Public Function Write(writer As GH_IWriter) As Boolean
      writer.SetInt32("GripCount", m_grips.Count)
      For i As Integer = 0 To m_grips.Count - 1
        Dim g As GH_IWriter = writer.CreateChunk("Grip", i)
        g.SetDouble("Parameter", m_grips(i).Parameter)
        g.SetInt32("ColourLeft", m_grips(i).ColourLeft.ToArgb())
        g.SetInt32("ColourRight", m_grips(i).ColourRight.ToArgb())
      Next
      Return True
    End Function
    Public Function Read(reader As GH_IReader) As Boolean
      m_grips.Clear()
      For i As Integer = 0 To reader.GetInt32("GripCount") - 1
        Dim g As GH_IReader = reader.FindChunk("Grip", i)
        m_grips.Add(New GH_Grip(g.GetDouble("Parameter"), Color.FromArgb(g.GetInt32("ColourLeft"))) With {.ColourRight = Color.FromArgb(g.GetInt32("ColourRight"))})
      Next
      Return True
    End Function
  End Class
End Namespace

Namespace Grasshopper.GUI.Base
  Public Enum GH_DigitAlign
    Left
    Right
  End Enum

  Public Class GH_DigitScrollerEventArgs
    Inherits EventArgs
    Public Sub New(value As Decimal)
      Me.Value = value
    End Sub
    Public ReadOnly Property Value As Decimal
  End Class
End Namespace

Namespace Grasshopper.GUI
  ''' <summary>A number control for menus: a new value, kept within its limits, raises ValueChanged.</summary>
  Public Class GH_DigitScroller
    Inherits Control

    Public Delegate Sub ValueChangedEventHandler(sender As Object, e As Base.GH_DigitScrollerEventArgs)
    Public Event ValueChanged As ValueChangedEventHandler

    Public Property MinimumValue As Decimal = Decimal.MinValue
    Public Property MaximumValue As Decimal = Decimal.MaxValue
    Public Property Digits As Integer
    Public Property DecimalPlaces As Integer
    Public Property AllowRadixDrag As Boolean
    Public Property AllowTextInput As Boolean
    Public Property DigitAlign As Base.GH_DigitAlign
    Public Property Prefix As String
    Public Property Suffix As String
    Private m_value As Decimal
    Public Property Value As Decimal
      Get
        Return m_value
      End Get
      Set(value As Decimal)
        value = Math.Round(Math.Max(MinimumValue, Math.Min(MaximumValue, value)), DecimalPlaces)
        If value = m_value Then Return
        m_value = value
        RaiseEvent ValueChanged(Me, New Base.GH_DigitScrollerEventArgs(value))
      End Set
    End Property
  End Class

  Public Class GH_MenuCustomControl
    Public Delegate Sub KeyDownEventHandler(sender As Object, e As KeyEventArgs)
  End Class
End Namespace
