Imports Grasshopper
Imports Grasshopper.Kernel
Imports Grasshopper.Kernel.Parameters
Imports Rhino
Imports Rhino.Geometry

Namespace VectorComponents

''' <summary>
''' Scales a vector to length 1 while keeping its direction.
''' </summary>
Public Class Component_UnitVector
    Inherits GH_Component

#Region " Properties "
  ''' <summary>
  ''' GH_Exposure is a flag set, so Or combines secondary placement with obscure hiding in the
  ''' toolbar.
  ''' </summary>
  Public Overrides ReadOnly Property Exposure As GH_Exposure
  Get
      Return GH_Exposure.secondary Or GH_Exposure.obscure
    End Get
  End Property
  Protected Overrides ReadOnly Property Icon As Drawing.Bitmap
    Get
      Return My.Resources.VectorUnitize_24x24
    End Get
  End Property
  Public Overrides ReadOnly Property ComponentGuid As Guid
    Get
      ' This fixed Guid is how saved definitions find the component again, so changing it breaks
      ' files that already use it.
      Return New Guid("{D2DA1306-259A-4994-85A4-672D8A4C7805}")
    End Get
  End Property
#End Region

#Region " Constructor "
  Public Sub New()
    MyBase.New("Unit Vector", "Unit", _
              "Unitize vector.", _
              "Vector", "Vector")
  End Sub
#End Region

#Region " Inputs/outputs "
  Protected Overrides Sub RegisterInputParams(pManager As Kernel.GH_Component.GH_InputParamManager)
		' Item access makes Grasshopper call SolveInstance once per incoming vector, matching
		' lists of inputs to outputs one to one.
		pManager.AddVectorParameter("Vector", "V", "Base vector", GH_ParamAccess.item)
	End Sub
  Protected Overrides Sub RegisterOutputParams(pManager As Kernel.GH_Component.GH_OutputParamManager)
    pManager.AddVectorParameter("Vector", "V", "Unit vector", GH_ParamAccess.item)
  End Sub
#End Region

#Region " Solver "
  Protected Overrides Sub SolveInstance(DA As Kernel.IGH_DataAccess)
    Dim _vec As Vector3d = Vector3d.Unset
    ' AndAlso skips IsValid when GetData fails; in either failing case nothing is set, so that
    ' iteration gives no output.
    If DA.GetData(0, _vec) AndAlso _vec.IsValid Then
      ' Example: (3, 4, 0) becomes (0.6, 0.8, 0). Vector3d is a structure, so only the local copy
      ' read from input changes.
      _vec.Unitize()
      ' Index 0 is the only output registered in RegisterOutputParams.
      DA.SetData(0, _vec)
    End If
  End Sub
#End Region

End Class
End Namespace
