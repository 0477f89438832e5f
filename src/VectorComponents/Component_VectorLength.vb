' Measures the length of one vector per iteration and writes it to the single number output.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_VectorLength
    Inherits GH_Component

#Region " Constructor "
  Public Sub New()
		MyBase.New("Vector Length", "VLen", _
			"Compute the length (amplitude) of a vector.", _
			"Vector", "Vector")
	End Sub
#End Region

#Region " Properties "
  Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.tertiary
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorLength_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      ' The stable identifier stored in saved definitions, through which existing files find this
      ' component.
      Return New Guid("{675E31BF-1775-48d7-BB8D-76B77786DD53}")
    End Get
  End Property
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Vector to measure", GH_ParamAccess.item)
	End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
		pManager.AddNumberParameter("Length", "L", "Vector length", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    ' Seeding with Vector3d.Unset lets IsValid reject a value that was never supplied.
    Dim _vector As Vector3d = Vector3d.Unset
    ' Only a vector that was read and passes IsValid is measured, and otherwise the output stays
    ' empty. (3,4,12) gives 13.
    If DA.GetData(0, _vector) AndAlso _vector.IsValid Then DA.SetData(0, _vector.Length)
  End Sub
#End Region

End Class
End Namespace
