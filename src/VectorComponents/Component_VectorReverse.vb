' Flips one vector per iteration to point the opposite way and keeps its length. An invalid or
' missing input leaves the output empty.
Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

Public Class Component_VectorReverse
    Inherits GH_Component

#Region " Properties "
    Public Overrides ReadOnly Property Exposure As GH_Exposure
    Get
      Return GH_Exposure.tertiary Or GH_Exposure.obscure
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorReverse_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      ' The stable identifier stored in saved definitions, which existing files use to find this
      ' component.
      Return New Guid("{D5788074-D75D-4021-B1A3-0BF992928584}")
    End Get
  End Property
#End Region

#Region " Constructor "
  Public Sub New()
    MyBase.New("Reverse", "Rev", _
               "Reverse a vector (multiply by -1).", _
               "Vector", "Vector")
  End Sub
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Base vector", GH_ParamAccess.item)
	End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
		pManager.AddVectorParameter("Vector", "V", "Reversed vector", GH_ParamAccess.item)
	End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
		' Seeding with Vector3d.Unset lets IsValid reject a value that was never supplied.
		Dim _vec As Vector3d = Vector3d.Unset
		If DA.GetData(0, _vec) AndAlso _vec.IsValid Then
      ' Reverse negates each component of the local structure copy, so (1,-2,3) becomes (-1,2,-3)
      ' with the same length.
      _vec.Reverse()
      DA.SetData(0, _vec)
    End If
  End Sub
#End Region

End Class
End Namespace
