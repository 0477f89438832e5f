Imports System.Runtime.InteropServices
Imports Grasshopper.Kernel

Public Class VectorComponentsInfo
  Inherits GH_AssemblyInfo

  Public Overrides ReadOnly Property Name As String
    Get
      Return "Vector Components"
    End Get
  End Property
  Public Overrides ReadOnly Property Icon As System.Drawing.Bitmap
    Get
      ' Return a 24x24 pixel bitmap to represent this GHA library.
      Return My.Resources.VectorComponentsLibrary
    End Get
  End Property
  Public Overrides ReadOnly Property Description As String
    Get
      ' Return a short string describing the purpose of this GHA library.
      Return "Provides components for point, vector and plane operations"
    End Get
  End Property
  Public Overrides ReadOnly Property License As Grasshopper.Kernel.GH_LibraryLicense
    Get
      Return GH_LibraryLicense.developer
    End Get
  End Property
  Public Overrides ReadOnly Property Version As String
    Get
      Return "1.0.0.0"
    End Get
  End Property
  Public Overrides ReadOnly Property Id As Guid
    Get
      Return New Guid("6029726d-3429-42ad-8023-62e9c9cf94ec")
    End Get
  End Property
  Public Overrides ReadOnly Property AuthorName As String
    Get
      Return "Example Vendor"
    End Get
  End Property
  Public Overrides ReadOnly Property AuthorContact As String
    Get
      Return "http://www.vendor.example"
    End Get
  End Property
End Class
