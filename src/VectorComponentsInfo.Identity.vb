Imports System.Runtime.InteropServices
Imports Grasshopper.Kernel

Partial Public Class VectorComponentsInfo
  Inherits GH_AssemblyInfo

  Public Overrides ReadOnly Property License As Grasshopper.Kernel.GH_LibraryLicense
    Get
      ' The runner prints License, Version, Id, AuthorName and AuthorContact on one line when it
      ' is started with no arguments.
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
      ' A new Guid is parsed from the same fixed text on each read, so every call returns an equal
      ' Id.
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
