' Sums a list of vectors, optionally unitizing each one first, and outputs both the total vector
' and its length. Because the Vectors input uses list access, each SolveInstance call handles one
' whole list. Hidden exposure keeps the component off the toolbar, while its GUID keeps it
' loadable in existing definitions.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Grasshopper.Kernel.Types
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_MassVectorAddition_OBSOLETE_AS_WELL
    Inherits GH_Component

#Region " Properties "
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.hidden
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorMassAddition_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      Return New Guid("{63F79E72-36C0-4489-A0C2-9DED0B9CA41F}")
    End Get
  End Property
#End Region

#Region " Constructor "
  Public Sub New()
		MyBase.New("Mass Addition", "MassAdd", _
			"Perform mass addition on a collection of vectors.", _
			"Vector", "Vector")
	End Sub
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
		pManager.AddVectorParameter("Vectors", "V", "Vectors to add", GH_ParamAccess.list)
		' Unitize defaults to False, so the vectors are added at their full lengths unless this
		' input is set.
		pManager.AddBooleanParameter("Unitize", "U", "Unitize vectors prior to addition", GH_ParamAccess.item, False)
	End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Total vector", GH_ParamAccess.item)
    pManager.AddNumberParameter("Length", "L", "Length of sum vector", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    Dim _input As New List(Of GH_Vector)
    Dim _unit As Boolean = Nothing
    Dim _vectors As List(Of Vector3d)
    ' Starting from zero means a list of only invalid vectors yields the zero vector with length
    ' 0.
    Dim sumVector As Vector3d = Vector3d.Zero
    ' An unreadable input or an empty list writes neither output.
    If DA.GetDataList(0, _input) AndAlso DA.GetData(1, _unit) AndAlso _input.Count <> 0 Then
      _vectors = New List(Of Vector3d)(_input.Count)
      For i As Integer = 0 To _input.Count - 1
        Dim _vector As Vector3d = _input(i).Value
        ' Invalid entries are dropped one by one, and the remaining vectors are still summed.
        If _vector.IsValid Then
          If _unit Then _vector.Unitize()
          _vectors.Add(_vector)
        End If
      Next
      For i As Integer = 0 To _vectors.Count - 1
        sumVector += _vectors(i)
      Next
      DA.SetData(0, sumVector)
      ' The length is taken from the final sum. For (1,0,0) and (0,2,0) the sum is (1,2,0) with
      ' length about 2.236. With Unitize on, the sum is (1,1,0) with length about 1.414.
      DA.SetData(1, sumVector.Length)
    End If
  End Sub
#End Region

End Class
End Namespace
