' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Autodesk.Revit.ApplicationServices: the application. The constructor, NewProjectDocument and
' OpenDocumentFile are for the host program that plays Revit's part.

Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.ApplicationServices

    Public Enum ProductType
        Architecture = 0
        [Structure] = 1
        MEP = 2
        Revit = 3
        LT = 4
        Unknown = 5
    End Enum

    Public Class Application
        Private ReadOnly _create As New Creation.Application
        Private ReadOnly _versionName As String
        Private ReadOnly _product As ProductType
        Private ReadOnly _structureEnabled As Boolean

        Public Sub New(Optional versionName As String = "Autodesk Revit 2023", Optional product As ProductType = ProductType.Revit, Optional isStructureEnabled As Boolean = True)
            _versionName = versionName : _product = product : _structureEnabled = isStructureEnabled
        End Sub

        Public ReadOnly Property Create As Creation.Application
            Get
                Return _create
            End Get
        End Property

        Public ReadOnly Property VersionName As String
            Get
                Return _versionName
            End Get
        End Property

        Public ReadOnly Property Product As ProductType
            Get
                Return _product
            End Get
        End Property

        Public ReadOnly Property IsStructureEnabled As Boolean
            Get
                Return _structureEnabled
            End Get
        End Property

        Public ReadOnly Property ShortCurveTolerance As Double
            Get
                Return Curve.ShortTolerance
            End Get
        End Property

        Public Property SharedParametersFilename As String = ""

        ' Nothing when no file is set or the file is missing.
        Public Function OpenSharedParameterFile() As DefinitionFile
            If String.IsNullOrEmpty(SharedParametersFilename) OrElse Not IO.File.Exists(SharedParametersFilename) Then Return Nothing
            Return New DefinitionFile(SharedParametersFilename)
        End Function

        ' A new project; with a template file (a saved stand-in document) it starts from that file's content.
        Public Function NewProjectDocument(templateFileName As String) As Document
            If Not String.IsNullOrEmpty(templateFileName) Then Return DocumentFile.Open(Me, templateFileName)
            Dim d As New Document(Me)
            d.Seed()
            Return d
        End Function

        Public Function OpenDocumentFile(fileName As String) As Document
            Return DocumentFile.Open(Me, fileName)
        End Function
    End Class

End Namespace
