' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Autodesk.Revit.Creation: the factories of the document and the application.

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure

Namespace Autodesk.Revit.Creation

    Public Class ItemFactoryBase
        Friend ReadOnly Doc As DB.Document

        Friend Sub New(doc As DB.Document)
            Me.Doc = doc
        End Sub

        ' A group and its group type; the members get the group's id.
        Public Function NewGroup(elementIds As ICollection(Of ElementId)) As Group
            If elementIds Is Nothing OrElse elementIds.Count = 0 OrElse elementIds.Any(Function(i) Doc.GetElement(i) Is Nothing) Then
                Throw New ArgumentException("The group needs existing elements.")
            End If
            Dim gt As New GroupType
            gt.Data("Name") = Doc.UniqueName(Of GroupType)("Group ")
            Doc.AddElement(gt)
            Dim g As New Group
            g.Data("TypeId") = gt.IdValue
            g.Data("Members") = elementIds.Select(Function(i) i.IntegerValue).ToList()
            Doc.AddElement(g)
            For Each i In elementIds
                Doc.GetElement(i).SetVal("GroupId", g.IdValue)
            Next
            Return g
        End Function

        ' The curve must lie in the sketch plane.
        Public Function NewModelCurve(geometryCurve As Curve, sketchPlane As SketchPlane) As ModelCurve
            Dim o = sketchPlane.V(Of XYZ)("Origin"), n = sketchPlane.V(Of XYZ)("DirNormal")
            If geometryCurve.Tessellate().Any(Function(p) Math.Abs((p - o).DotProduct(n)) > 0.000001) Then Throw New ArgumentException("The curve is not in the sketch plane.")
            Dim mc As ModelCurve = If(TypeOf geometryCurve Is Line, New ModelLine, New ModelCurve)
            mc.Data("Curve") = geometryCurve
            mc.Data("OwnerId") = sketchPlane.IdValue
            Doc.AddElement(mc)
            Return mc
        End Function
    End Class

    Public Class Document
        Inherits ItemFactoryBase

        Friend Sub New(doc As DB.Document)
            MyBase.New(doc)
        End Sub

        Public Function NewFamilyInstance(location As XYZ, symbol As FamilySymbol, level As Level, structuralType As StructuralType) As FamilyInstance
            ' A beam or brace placed at a point gets a location line of default length from it.
            If structuralType = StructuralType.Beam OrElse structuralType = StructuralType.Brace Then Return Place(symbol, Nothing, level, structuralType, "Curve", Line.CreateBound(location, location + XYZ.BasisX))
            Return Place(symbol, Nothing, level, structuralType, "Point", location)
        End Function

        Public Function NewFamilyInstance(location As XYZ, symbol As FamilySymbol, host As Element, level As Level, structuralType As StructuralType) As FamilyInstance
            Return Place(symbol, host, level, structuralType, "Point", location)
        End Function

        Public Function NewFamilyInstance(curve As Curve, symbol As FamilySymbol, level As Level, structuralType As StructuralType) As FamilyInstance
            Return Place(symbol, Nothing, level, structuralType, "Curve", curve)
        End Function

        ' Records the level parameters Revit gives each kind of structural instance.
        Private Function Place(symbol As FamilySymbol, host As Element, level As Level, st As StructuralType, key As String, where As Object) As FamilyInstance
            If symbol Is Nothing OrElse where Is Nothing Then Throw New ArgumentNullException(NameOf(symbol))
            If Not symbol.IsActive Then Throw New ArgumentException("The symbol is not active.")
            Dim fi As New FamilyInstance
            If symbol.Data.ContainsKey("Cat") Then fi.Data("Cat") = symbol.Data("Cat")
            fi.Data("TypeId") = symbol.IdValue
            fi.Data("StructuralType") = CInt(st)
            fi.Data(key) = where
            If level IsNot Nothing Then fi.Data("LevelId") = level.IdValue
            If host IsNot Nothing AndAlso Not TypeOf host Is Level Then fi.Data("HostId") = host.IdValue
            Doc.AddElement(fi)
            fi.TakeInstanceParameters()
            If level Is Nothing Then Return fi
            Dim z0 = If(TypeOf where Is XYZ, DirectCast(where, XYZ).Z, DirectCast(where, Curve).GetEndPoint(0).Z) - level.Elevation
            Dim z1 = If(TypeOf where Is XYZ, z0, DirectCast(where, Curve).GetEndPoint(1).Z - level.Elevation)
            Select Case st
                Case StructuralType.Column
                    fi.InitParam(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM, level.IdValue)
                    fi.InitParam(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM, level.IdValue)
                    fi.InitParam(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM, z0)
                    fi.InitParam(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM, z1)
                Case StructuralType.Beam, StructuralType.Brace
                    fi.InitParam(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM, level.IdValue)
                Case Else
                    fi.InitParam(BuiltInParameter.FAMILY_LEVEL_PARAM, level.IdValue)
                    fi.InitParam(BuiltInParameter.INSTANCE_ELEVATION_PARAM, z0)
            End Select
            Return fi
        End Function

        ' A rectangular opening in the wall between two corner points.
        Public Function NewOpening(wall As Wall, pntStart As XYZ, pntEnd As XYZ) As Opening
            If wall Is Nothing OrElse pntStart Is Nothing OrElse pntEnd Is Nothing Then Throw New ArgumentNullException(NameOf(wall))
            ' Only the two corners and the host id are recorded; unlike Revit, where the new
            ' opening cuts the wall, this stub leaves the wall itself unchanged.
            Dim o As New Opening
            o.Data("Name") = "Opening"
            o.Data("Cat") = CInt(BuiltInCategory.OST_SWallRectOpening)
            o.Data("HostId") = wall.IdValue
            o.Data("Corner1") = pntStart
            o.Data("Corner2") = pntEnd
            Doc.AddElement(o)
            Return o
        End Function
    End Class

    Public Class Application
        Friend Sub New()
        End Sub

        Public Function NewElementSet() As ElementSet
            Return New ElementSet
        End Function

        Public Function NewCategorySet() As CategorySet
            Return New CategorySet
        End Function

        Public Function NewCurveArray() As CurveArray
            Return New CurveArray
        End Function

        Public Function NewInstanceBinding(categories As CategorySet) As InstanceBinding
            Return New InstanceBinding(categories)
        End Function

        Public Function NewTypeBinding(categories As CategorySet) As TypeBinding
            Return New TypeBinding(categories)
        End Function
    End Class

End Namespace
