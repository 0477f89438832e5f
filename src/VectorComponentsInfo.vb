Imports System

Imports Grasshopper.Kernel

''' <summary>
''' Identifies the library to Grasshopper. The components themselves choose the "Vector" tab in
''' their own constructors.
''' </summary>
Partial Public Class VectorComponentsInfo
	Inherits GH_AssemblyInfo
	Public Overrides ReadOnly Property Name As String
		Get
			Return "VectorComponents"
		End Get
	End Property

	'Return a 24x24 pixel bitmap to represent this GHA library.
	Public Overrides ReadOnly Property Icon As System.Drawing.Bitmap
		Get
			' Nothing means this library supplies no icon of its own.
			Return Nothing
		End Get
	End Property

	'Return a short string describing the purpose of this GHA library.
	Public Overrides ReadOnly Property Description As String
		Get
			Return "A vector-based Grasshopper component library"
		End Get
	End Property
   End Class
