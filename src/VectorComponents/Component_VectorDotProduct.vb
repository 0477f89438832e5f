Imports System.Drawing
Imports Grasshopper.Kernel
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents
  ''' <summary>
  ''' Outputs A·B for one pair of vectors per solve. With Unitize on and both vectors non-zero, the
  ''' result is the cosine of the angle between them.
  ''' </summary>
  Public Class Component_VectorDotProduct
    Inherits GH_Component

    Sub New()
      MyBase.New("Dot Product", "DProd", _
                 "Compute vector dot product.", _
                 "Vector", "Vector" _
                )
    End Sub

    Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
      pManager.AddVectorParameter("Vector A", "A", "First vector", GH_ParamAccess.item)
      pManager.AddVectorParameter("Vector B", "B", "Second vector", GH_ParamAccess.item)
      pManager.AddBooleanParameter("Unitize", "U", "Unitize input", GH_ParamAccess.item, False)
    End Sub

    Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
      pManager.AddNumberParameter("Dot product", "D", "Vector dot product", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
      Dim A As Vector3d = Vector3d.Unset
      Dim B As Vector3d = Vector3d.Unset
      ' Nothing converts to False for a Boolean, which matches the input's own default.
      Dim bUnitize As Boolean = Nothing

      If Not DA.GetData(0, A) Then Return
      If Not DA.GetData(1, B) Then Return
      If Not DA.GetData(2, bUnitize) Then Return

      ' Unset or otherwise invalid vectors leave the output empty rather than producing a number.
      If Not A.IsValid OrElse Not B.IsValid Then Return

      If bUnitize Then
        A.Unitize()
        B.Unitize()
      End If

      ' Vector3d * Vector3d is the dot product. Example: (1,2,0)·(3,0,0) = 3; unitized,
      ' (0.447,0.894,0)·(1,0,0) ≈ 0.447.
      DA.SetData(0, A * B)
    End Sub

    Public Overrides ReadOnly Property Exposure() As GH_Exposure
      Get
        Return GH_Exposure.tertiary + GH_Exposure.obscure
      End Get
    End Property

    Protected Overrides ReadOnly Property Icon() As Bitmap
      Get
        Return My.Resources.VectorDotProduct_24x24
      End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid() As Guid
      Get
        ' Saved definitions find this component by this GUID, so changing it breaks existing
        ' files.
        Return New Guid("{43B9EA8F-F772-40f2-9880-011A9C3CBBB0}")
      End Get
    End Property
  End Class


  ' ============================================================================
  Public Class Component_VectorAngle_OBSOLETE
    Inherits GH_Component

    Sub New()
      MyBase.New("Angle", "Angle", _
                 "Compute the angle between two vectors.", _
                 "Vector", "Vector" _
                )
    End Sub

    Public Overrides ReadOnly Property Exposure() As GH_Exposure
      Get
        ' Hidden exposure keeps this component out of the toolbar, while files that use its GUID
        ' still load it. Component_VectorAngle gives the same outputs plus an optional plane.
        Return GH_Exposure.hidden
      End Get
    End Property

    Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
      pManager.AddVectorParameter("Vector A", "A", "First vector", GH_ParamAccess.item)
      pManager.AddVectorParameter("Vector B", "B", "Second vector", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
      pManager.AddNumberParameter("Angle", "A", "Angle (in radians) between vectors", GH_ParamAccess.item)
      pManager.AddNumberParameter("Reflex", "R", "Reflex angle (in radians) between vectors", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
      Dim A As Vector3d = Vector3d.Unset
      Dim B As Vector3d = Vector3d.Unset

      If Not DA.GetData(Of Rhino.Geometry.Vector3d)(0, A) Then Return
      If Not DA.GetData(Of Rhino.Geometry.Vector3d)(1, B) Then Return

      If Not A.IsValid OrElse Not B.IsValid Then Return

      ' A failure to unitize either vector reports the same error, and no output is set.
      If Not A.Unitize() Or Not B.Unitize() Then
        AddRuntimeMessage(GH_RuntimeMessageLevel.Error, "Vector is zero-length")
        Return
      End If

      'In case A and B are a tiny bit off of unit length, the dot product
      'will be a value slightly > 1.0 or < -1.0 which will make acos fail.
      'So we clamp the vectors dot product to the interval [-1.0 , +1.0]
      Dim angle As Double =  Math.Acos(Math.Max(Math.Min(A * B, 1.0), -1.0))
      ' Here the angle is always in [0, π], so the reflex angle always lies in [π, 2π].
      Dim reflex As Double = Math.PI * 2 - angle

      DA.SetData(0, New Grasshopper.Kernel.Types.GH_Number(angle))
      DA.SetData(1, New Grasshopper.Kernel.Types.GH_Number(reflex))
    End Sub

    Protected Overrides ReadOnly Property Icon() As Bitmap
      Get
        Return My.Resources.VectorAngle_24x24
      End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid() As Guid
      Get
        Return New Guid("{152A264E-FC74-40e5-88CC-D1A681CD09C3}")
      End Get
    End Property
  End Class

  ' ============================================================================
  Public Class Component_VectorAngle
    Inherits GH_Component

    ''' <summary>
    ''' Gives the unsigned 3D angle by default. When a valid plane is supplied, it gives the angle
    ''' oriented about the plane's Z axis.
    ''' </summary>
    Sub New()
      MyBase.New("Angle", "Angle", _
                 "Compute the angle between two vectors.", _
                 "Vector", "Vector" _
                )
    End Sub


    Protected Overrides Sub RegisterInputParams(ByVal pManager As GH_InputParamManager)
      pManager.AddVectorParameter("Vector A", "A", "First vector", GH_ParamAccess.item)
      pManager.AddVectorParameter("Vector B", "B", "Second vector", GH_ParamAccess.item)
      pManager.AddPlaneParameter("Plane", "P", "Optional plane for 2D angle", GH_ParamAccess.item)
      pManager.Param(2).Optional = True
    End Sub

    Protected Overrides Sub RegisterOutputParams(ByVal pManager As GH_OutputParamManager)
      pManager.AddNumberParameter("Angle", "A", "Angle (in radians) between vectors", GH_ParamAccess.item)
      pManager.AddNumberParameter("Reflex", "R", "Reflex angle (in radians) between vectors", GH_ParamAccess.item)
    End Sub

    Protected Overrides Sub SolveInstance(ByVal DA As IGH_DataAccess)
      Dim A As Vector3d = Vector3d.Unset
      Dim B As Vector3d = Vector3d.Unset
      Dim P As Plane = Plane.Unset

      If Not DA.GetData(0, A) Then Return
      If Not DA.GetData(1, B) Then Return
      If Not A.IsValid OrElse Not B.IsValid Then Return

      ' Exact equality is tested before any unitizing, so two identical zero vectors give 0 and 2π
      ' instead of an error. A = -B gives π for both outputs.
      If A = B Then
        DA.SetData(0, 0)
        DA.SetData(1, RhinoMath.TwoPI)
        Return
      ElseIf A = -B Then
        DA.SetData(0, Math.PI)
        DA.SetData(1, Math.PI)
        Return
      End If

      ' The plane is optional. When it is absent, P stays Plane.Unset, which is invalid, so the 3D
      ' branch runs.
      Call DA.GetData(2, P)
      Dim err As String = Nothing
      Dim angle As Double = Double.NaN

      If Not P.IsValid Then
        'No plane, so simply compute the 3D angle between A and B
        angle = Angle_3D(A, B, err)
      Else
        'Valid plane, so project A and B onto the plane Origin, XAxis & YAxis
        'and compute the 2D angle between said projected vectors
        angle = Angle_2D(A, B, P, err)
      End If

      ' Both helpers set err whenever they return NaN, so a non-finite angle always comes with a
      ' message.
      If Not Rhino.RhinoMath.IsValidDouble(angle) Then
        Me.AddRuntimeMessage(GH_RuntimeMessageLevel.Error, err)
        Return
      End If

      DA.SetData(0, angle)
      ' In the 2D case the angle may exceed π, and then the reflex angle is below π.
      DA.SetData(1, Math.PI * 2 - angle)
    End Sub


    ''' <summary>
    ''' A and B are structures passed ByVal, so unitizing them here does not change the caller's
    ''' vectors. Returns an angle in [0, π], or NaN with str_error set when either vector has zero
    ''' length.
    ''' </summary>
    Public Shared Function Angle_3D(ByVal A As Vector3d, ByVal B As Vector3d, <System.Runtime.InteropServices.Out()> ByRef str_error As String) As Double
      'In case A and B are a tiny bit off of unit length, the dot product
      'will be a value slightly > 1.0 or < -1.0 which will make acos fail.
      'So we clamp the vectors dot product to the interval [-1.0 , +1.0]
      If Not A.Unitize() Then
        str_error= "First vector is zero-length"
        Return Double.NaN
      End If
      If Not B.Unitize() Then
        str_error= "Second vector is zero-length"
        Return Double.NaN
      End If

      Return Math.Acos(Math.Max(Math.Min(A * B, 1.0), -1.0))
    End Function


    ''' <summary>
    ''' Projects both vectors into P and returns the counter-clockwise angle from A to B, seen
    ''' looking down P's Z axis, in [0, 2π).
    ''' </summary>
    Public Shared Function Angle_2D(ByVal A As Vector3d, ByVal B As Vector3d, ByVal P As Plane, <System.Runtime.InteropServices.Out()> ByRef str_error As String) As Double
      'Project A & B onto Plane
      Dim a_prj As Point3d = P.Origin + A
      Dim b_prj As Point3d = P.Origin + B
      ' Adding each vector to the origin and taking the closest point on the plane removes the
      ' vector's component along P's Z axis.
      a_prj = P.ClosestPoint(a_prj)
      b_prj = P.ClosestPoint(b_prj)

      ' A vector parallel to the plane normal projects to zero length, so it is reported here
      ' rather than producing an undefined angle.
      Dim v_a As Vector3d = (a_prj - P.Origin) : If Not v_a.Unitize Then 
        str_error= "First vector is zero-length after projection onto the Plane"
        Return double.NaN
      End If
      Dim v_b As Vector3d = (b_prj - P.Origin) : If Not v_b.Unitize Then 
        str_error= "Second vector is zero-length after projection onto the Plane"
        Return double.NaN
      End If
        
      'See "Angle_3D" above for explination of the aCos
      Dim angle As Double = Math.Acos(Math.Max(Math.Min(v_a * v_b, 1.0), -1.0))
    
      'Check for identical or opposite vectors (within tolerance) to avoid
      'tiny errors ending up causing us to get the oriented angle backwards
      If Math.Abs(angle) < 1.0e-6 Then
        Return 0

      ElseIf Math.Abs(angle - Math.PI) < 1.0e-6 Then
        Return Math.PI

      Else
        'Note, if the 2 projected vectors are parralel, then the crossproduct
        'will end up being the Zero Vector, and so it will end up being
        'Perpendicular to the Planes Z-Axis. Hence the following test
        'will fail to detect it is parralel, leading to the angle being
        'flipped to the wrong value.  But since cross-product(v_a, v_b)
        'IS PARRALEL only in the case where the angle is 0 (already
        'dealt with above) or PI (dealt with above), then it does not
        'matter as all other cases the > cross-product will be perpendicular

        'Check if vector is coming toward viewer out of screen, or
        'going away into screen, and flip the angle accordingly
        Select Case P.ZAxis.IsParallelTo(Vector3d.CrossProduct(v_a, v_b))
          ' IsParallelTo returns 1 when the cross product points along +Z. Example in the world XY
          ' plane: A = X and B = Y give a cross product of +Z and an angle of π/2; swapping them
          ' gives −Z and 3π/2.
          Case 1   '+ve
            Return angle
          ' Covers both −1 (antiparallel) and 0 (not parallel).
          Case Else
            Return 2.0 * Math.PI - angle
        End Select
      End If
    End Function

    Public Overrides ReadOnly Property Exposure() As GH_Exposure
      Get
        Return GH_Exposure.tertiary + GH_Exposure.obscure
      End Get
    End Property

    Protected Overrides ReadOnly Property Icon() As Bitmap
      Get
        Return My.Resources.VectorAngle_24x24
      End Get
    End Property

    Public Overrides ReadOnly Property ComponentGuid() As Guid
      Get
        ' Saved files reference this component by its GUID, so keep it fixed.
        Return New Guid("{B464FCCB-50E7-41bd-9789-8438DB9BEA9F}")
      End Get
    End Property
  End Class
End Namespace
