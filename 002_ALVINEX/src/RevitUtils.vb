' Static helpers for a Revit add-in. They gather elements of one class from the active document,
' look up types, families, levels and parameters by name, read or create shared-parameter groups
' and definitions, and write numbers, text, dimensions and materials into family symbol and
' instance parameters. GetAllMaterial fills the shared lists m_concretes and m_steels, and
' SetParameter_Conc, SetParameter_Steel and SetParameter_Steel2 read them by position, so it must
' run first. The mapped setters each resolve their target names through Commons, try the symbol
' and then the instance, skip missing or read-only parameters, and log failed writes through
' Convertlog.Log.wm.
Imports System.Text
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ALVINEX.RevitData
Imports App.Resources

Public Class RevitUtils

    Public Shared con_Materials As MaterialMap()
    Public Shared steel_Materials As MaterialMap()
    Public Shared rebar_Materials As MaterialMap()
    ''' <summary>
    ''' Filled by GetAllMaterial, which clears it first, so it holds only the latest run;
    ''' SetParameter_Steel and SetParameter_Steel2 take their index as a position in this list.
    ''' </summary>
    Public    Shared m_steels As New List(Of MaterialMap)
    ''' <summary>
    ''' Filled by GetAllMaterial in the same way; SetParameter_Conc indexes into it, so an index is
    ''' only valid until the next GetAllMaterial call.
    ''' </summary>
    Public    Shared m_concretes As New List(Of MaterialMap)
    ''' <summary>
    ''' Receives every material that GetAllMaterial places in neither the concrete nor the steel
    ''' list.
    ''' </summary>
    Public Shared m_other As New List(Of MaterialMap)

    ''' <summary>
    ''' Each member has an explicit number, so the values stay the same if the members are
    ''' reordered.
    ''' </summary>
    Public Enum MaterialType
        Unassigned = 0
        Concrete = 1
        Steel = 2
        Generic = 3
        Wood = 4
    End Enum

    'get Parameter by name from Element
    Public Shared Function FindParameter(ByVal elem As Element, ByVal targetName As String) As Parameter

        ' Linear search over every parameter of the element; the first parameter whose definition
        ' name equals targetName is returned, and Nothing is returned when none does.
        Dim parameters As ParameterSet = elem.Parameters

        ' An empty set returns early, with the same result the loop would give.
        If parameters.IsEmpty Then
            'No Parameter
            Return Nothing
        End If

        Dim param As Parameter
        For Each param In parameters

            Dim defName As String = param.Definition.Name
            If defName = targetName Then
                Return param
            End If
        Next

        Return Nothing
    End Function

    ' get the whole Groups of the model
    Public Shared Function GetAllGroups(ByVal revitApp As UIApplication) As ElementSet

        ' The set is created through the application's Create object and filled from a
        ' class-filtered collector over the active UI document.
        Dim group_list As ElementSet = revitApp.Application.Create.NewElementSet
        Dim classGroup As New ElementClassFilter(GetType(Group))
        Dim groupsClassCollector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        groupsClassCollector.WherePasses(classGroup)

        Dim elementIdForGroupIterator As System.Collections.IEnumerator = groupsClassCollector.GetElementIterator

        While elementIdForGroupIterator.MoveNext
            Dim elem As Element = CType(elementIdForGroupIterator.Current, Element)
            ' Only elements that really are Group are inserted, so the set holds nothing but
            ' groups.
            If TypeOf elem Is Group Then
                group_list.Insert(elem)
            End If
        End While
        Return group_list
    End Function

    ' get the whole GroupTypes of the model
    Public Shared Function GetAllGroupTypes(ByVal revitApp As UIApplication) As ElementSet

        ' Same pattern as GetAllGroups, with GroupType in place of Group.
        Dim typeList As ElementSet = revitApp.Application.Create.NewElementSet
        Dim classGroupType As New ElementClassFilter(GetType(GroupType))
        Dim groupTypeClassCollector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        groupTypeClassCollector.WherePasses(classGroupType)

        Dim elementIdForGroupTypeIterator As System.Collections.IEnumerator = groupTypeClassCollector.GetElementIterator

        While elementIdForGroupTypeIterator.MoveNext
            Dim elem As Element = CType(elementIdForGroupTypeIterator.Current, Element)
            If TypeOf elem Is GroupType Then
                typeList.Insert(elem)
            End If
        End While
        Return typeList
    End Function

    ' get the whole Levels of the model
    Public Shared Function GetAllLevels(ByVal revitApp As UIApplication) As ElementSet

        Dim levelSet As ElementSet = revitApp.Application.Create.NewElementSet

        'a filtered element collector is constrained by class, built-in category, or both a class and a built-in category
        Dim collector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        ' OfClass limits the collector to Level elements before ToElements materialises them.
        Dim elements As ICollection = collector.OfClass(GetType(Level)).ToElements()

        For Each element As Element In elements
            Dim level As Level = TryCast(element, Level)
            ' Every element the collector returned is inserted.
            levelSet.Insert(element)
        Next

        Return levelSet
    End Function

    ' get the whole materials of the model
    Public Shared Sub GetAllMaterial(ByVal revitApp As UIApplication)

        'a filtered element collector is constrained by class, built-in category, or both a class and a built-in category
        Dim collector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        ' Each call rebuilds the three material lists from scratch. The clears that follow keep
        ' entries from an earlier call out of the result.
        Dim elements As ICollection = collector.OfClass(GetType(Material)).ToElements()
        m_steels.Clear()
        m_concretes.Clear()
        m_other.Clear()

        For Each element As Element In elements
            Dim mat As Material = TryCast(element, Material)
            'Search for concrete
            If (((InStr(element.Name, EncodedStringTable.д())) > 0)) Then
                m_concretes.Add(New MaterialMap(mat))
                'Search for steel Material
            ElseIf (((InStr(element.Name, EncodedStringTable.е())) > 0)) Then
                m_steels.Add(New MaterialMap(mat))
            Else
                'Get the structural material type.  
                'This is the parameter that steers how the 3D view materials are displayed in different phases (conc.=grey, Steel=steel object)
                Dim MatParam As Parameter = element.Parameter(BuiltInParameter.PHY_MATERIAL_PARAM_TYPE)
                If (MatParam IsNot Nothing) Then
                    ' The parameter stores the enum as an integer, so it is compared with the
                    ' enum's integer value.
                    If MatParam.AsInteger = CInt(Autodesk.Revit.DB.Structure.StructuralMaterialType.Concrete) Then
                        m_concretes.Add(New MaterialMap(mat))
                        ' Continue For stops the material from also reaching m_other below.
                        Continue For
                    ElseIf MatParam.AsInteger = CInt(Autodesk.Revit.DB.Structure.StructuralMaterialType.Steel) Then
                        m_steels.Add(New MaterialMap(mat))
                        Continue For
                    End If
                End If
                ' Materials without the type parameter, or with a type other than concrete or
                ' steel (for example wood), land here. Each material therefore goes into exactly
                ' one of the three lists.
                m_other.Add(New MaterialMap(mat))
            End If
        Next
    End Sub

    ' get the whole GroupTypes of the model
    Public Shared Function GetAllModelGroupTypes(ByVal revitApp As UIApplication) As ElementSet

        ' Same collection as GetAllGroupTypes, but it keeps only group types whose type name
        ' equals a fixed text from EncodedStringTable.
        Dim typeList As ElementSet = revitApp.Application.Create.NewElementSet
        Dim classGroupType As New ElementClassFilter(GetType(GroupType))
        Dim groupTypeClassCollector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        groupTypeClassCollector.WherePasses(classGroupType)

        Dim elementIdForGroupTypeIterator As System.Collections.IEnumerator = groupTypeClassCollector.GetElementIterator

        While elementIdForGroupTypeIterator.MoveNext

            Dim elem As Element = CType(elementIdForGroupTypeIterator.Current, Element)
            If TypeOf elem Is GroupType Then
                Dim gt As GroupType = TryCast(elem, GroupType)
                Try
                    ' If the parameter is missing or AsString gives Nothing, the next lines throw;
                    ' the empty Catch then skips that type.
                    Dim grptype_cname As String = gt.Parameter(BuiltInParameter.ALL_MODEL_TYPE_NAME).AsString
                    ' String.Equals is an ordinal, case-sensitive comparison.
                    If (grptype_cname.Equals(EncodedStringTable.г()) = True) Then
                        typeList.Insert(elem)
                    End If
                Catch
                End Try
            End If
        End While
        Return typeList
    End Function

    ''' <summary>
    ''' Returns every family instance in the active document whose category name equals catname.
    ''' </summary>
    Public Shared Function GetAllStandardFamilyInstancesForACategory(ByVal revitApp As UIApplication, ByVal catname As String) As ElementSet

        Dim typeList As ElementSet = revitApp.Application.Create.NewElementSet
        Dim classfamilyinstance As New ElementClassFilter(GetType(FamilyInstance))
        Dim familyinstanceClassCollector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        familyinstanceClassCollector.WherePasses(classfamilyinstance) ' as with elementclass ... family instance

        Dim elementIdForInstanceIterator As System.Collections.IEnumerator = familyinstanceClassCollector.GetElementIterator

        While elementIdForInstanceIterator.MoveNext

            Dim elem As Element = CType(elementIdForInstanceIterator.Current, Element)
            If TypeOf elem Is FamilyInstance Then

                Try
                    ' check if category is one required by TALTANOR here!
                    If elem.Category.Name.Equals(catname) Then
                        typeList.Insert(elem)
                    End If
                Catch
                End Try
            End If
        End While
        Return typeList

    End Function

    ' get the whole Views of the model
    Public Shared Function GetAllViews(ByVal revitApp As UIApplication) As ElementSet

        Dim viewSet As ElementSet = revitApp.Application.Create.NewElementSet

        'a filtered element collector is constrained by class, built-in category, or both a class and a built-in category
        Dim collector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        ' Every element that passes the View class filter is inserted, whatever kind of view it
        ' is.
        Dim elements As ICollection = collector.OfClass(GetType(View)).ToElements()

        For Each element As Element In elements
            Dim v As View = TryCast(element, View)
            viewSet.Insert(element)
        Next

        Return viewSet
    End Function

    ' get the whole Walls of the model
    Public Shared Function GetAllWalls(ByVal revitApp As UIApplication) As ElementSet

        Dim wall_list As ElementSet = revitApp.Application.Create.NewElementSet

        Dim classWall As New ElementClassFilter(GetType(Wall))
        Dim wallClassCollector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        wallClassCollector.WherePasses(classWall)

        Dim elementIdForWallIterator As System.Collections.IEnumerator = wallClassCollector.GetElementIterator

        While elementIdForWallIterator.MoveNext
            Dim elem As Element = CType(elementIdForWallIterator.Current, Element)
            If TypeOf elem Is Wall Then
                wall_list.Insert(elem)
            End If
        End While

        Return wall_list
    End Function

    ' get a walltype by Family Name
    Public Shared Function GetWallType(ByVal revitApp As UIApplication, ByVal familyName As String) As WallType


        Dim classWallType As New ElementClassFilter(GetType(WallType))
        Dim wallTypeClassCollector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        ' OfClass narrows the collector to WallType, so the For Each cast below holds for every
        ' element.
        wallTypeClassCollector.OfClass(GetType(WallType))

        For Each elem As WallType In wallTypeClassCollector

            ' compare family names. If the same --> get the walltype
            If elem.Name = familyName Then  ' this comparison seems to be independent of family version number (issue from GetFamilySymbol).
                Return elem
            End If
        Next

        ' Reached only when no wall type has that name.
        Return Nothing

    End Function

    ' get the whole WallTypes of the model
    Public Shared Function GetAllWallTypes(ByVal revitApp As UIApplication) As ElementSet

        Dim typeList As ElementSet = revitApp.Application.Create.NewElementSet
        Dim classWallType As New ElementClassFilter(GetType(WallType))
        Dim wallTypeClassCollector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        ' Unlike GetWallType, this returns all wall types, with no name filter.
        wallTypeClassCollector.OfClass(GetType(WallType))

        For Each elem As WallType In wallTypeClassCollector

            typeList.Insert(elem)
        Next

        Return typeList
    End Function

    ' get the whole Floors of the model
    Public Shared Function GetAllFloors(ByVal revitApp As UIApplication) As ElementSet

        Dim floor_list As ElementSet = revitApp.Application.Create.NewElementSet

        Dim classFloor As New ElementClassFilter(GetType(Floor))
        Dim floorClassCollector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        ' Same pattern as GetAllWalls, filtered to Floor.
        floorClassCollector.WherePasses(classFloor)

        Dim elementIdForFloorIterator As System.Collections.IEnumerator = floorClassCollector.GetElementIterator

        While elementIdForFloorIterator.MoveNext
            Dim elem As Element = CType(elementIdForFloorIterator.Current, Element)
            If TypeOf elem Is Floor Then
                floor_list.Insert(elem)
            End If
        End While

        Return floor_list
    End Function

    ''' <summary>
    ''' Returns the first floor type whose Name equals familyName, or Nothing.
    ''' </summary>
    Public Shared Function GetFloorType(ByVal revitApp As UIApplication, ByVal familyName As String) As FloorType

        Dim floorType As FloorType = Nothing

        Dim floorfs As ElementSet = revitApp.Application.Create.NewElementSet
        Dim classFloorType As New ElementClassFilter(GetType(FloorType))
        Dim floorTypeClassCollector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        floorTypeClassCollector.OfClass(GetType(FloorType))

        For Each elem As FloorType In floorTypeClassCollector

            ' compare family names. If the same --> get the floortype
            If elem.Name = familyName Then ' this comparison seems to be independent of family version number (issue from GetFamilySymbol).
                Return elem
            End If
        Next

        Return Nothing

    End Function

    ' get the whole FloorTypes of the model
    Public Shared Function GetAllFloorTypes(ByVal revitApp As UIApplication) As ElementSet

        Dim typeList As ElementSet = revitApp.Application.Create.NewElementSet
        Dim classFloorType As New ElementClassFilter(GetType(FloorType))
        Dim floorTypeClassCollector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        ' Every FloorType in the active document goes into the set, without filtering.
        floorTypeClassCollector.OfClass(GetType(FloorType))

        For Each elem As FloorType In floorTypeClassCollector

            typeList.Insert(elem)
        Next

        Return typeList
    End Function

    'Parameter Mgr.
    Public Shared Function GetElemParam(ByVal elem As Element, ByVal name As String) As Parameter

        'search from parameter list if there is a match
        For Each param As Parameter In elem.Parameters
            ' Same first-match rule as FindParameter, without the empty-set shortcut; the result
            ' is Nothing when nothing matches.
            If (param.Definition.Name = name) Then
                Return param
            End If
        Next
        Return Nothing
    End Function

    ' get the family with the right name
    Public Shared Function GetFamily(ByVal doc As Document, ByVal familyName As String) As Family

        ' get the data from ribbon menu and settings panel
        Dim revitApp As UIApplication = RevitCommandData.Application

        ' The search runs over the active document of RevitCommandData.Application, and the first
        ' family whose name equals familyName is returned.
        Dim collector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        Dim elements As ICollection = collector.OfClass(GetType(Family)).ToElements()

        For Each element As Element In elements
            Dim family As Family = TryCast(element, Family)
            ' compare type names. If the same --> get the family symbol
            If element.Name = familyName Then  ' this comparison seems to be independent of family version number (issue from GetFamilySymbol).
                Return family
            End If
        Next

        Return Nothing

    End Function

    ' get the family symbol with the right name
    Public Shared Function GetFamilySymbol(ByVal doc As Document, ByVal familyName As String, ByVal typeName As String) As FamilySymbol

        ' get the data from ribbon menu and settings panel
        Dim revitApp As UIApplication = RevitCommandData.Application

        Dim collector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        ' Families come from the active document of RevitCommandData.Application.
        Dim elemIterator As System.Collections.IEnumerator = collector.OfClass(GetType(Family)).GetElementIterator

        While elemIterator.MoveNext

            Dim elem As Element = CType(elemIterator.Current, Element)
            If TypeOf elem Is Family Then

                Dim family As Family = TryCast(elem, Family)

                ' compare family names. If the same --> get the family symbol
                If (elem.Name.Equals(familyName)) Then  ' this comparison seems to be independent of family version number (issue from GetFamilySymbol).

                    Dim famTypeId As ElementId = Nothing
                    ' Each symbol id of the matching family is checked in turn.
                    For Each famTypeId In family.GetFamilySymbolIds ' gets all the types associated with the family

                        ' The ids come from a family in the active document but are resolved
                        ' through doc, so the two are expected to be the same document.
                        Dim fSym As FamilySymbol = TryCast(doc.GetElement(famTypeId), FamilySymbol)

                        ' compare type names. If the same --> get the family symbol
                        If (fSym.Name.Equals(typeName)) Then
                            ' The first symbol whose name exactly equals typeName is returned. If
                            ' nothing matches, the loop moves on to later families that share the
                            ' name.
                            Return fSym
                        End If

                    Next        ' end of loop over elemtypes
                End If
            End If
        End While

        Return Nothing

    End Function

    ' get the Level with the right Level name
    Public Shared Function GetLevel(ByVal revitApp As UIApplication, ByVal LvlName As String) As Level


        Dim levelRet As Level = Nothing
        Dim level As Level = Nothing
        Dim collector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        Dim elements As ICollection = collector.OfClass(GetType(Level)).ToElements()

        ' Exit For stops at the first level with that name; levelRet stays Nothing when none
        ' matches.
        For Each element As Element In elements

            If element.Name = LvlName Then
                level = TryCast(element, Level)
                levelRet = level
                Exit For
            End If

        Next
        Return levelRet
    End Function

    ' get the Level with the right Level name
    Public Shared Function GetLevelElement(ByVal revitApp As UIApplication, ByVal LvlName As String) As Element

        Dim levelElemRet As Element = Nothing
        Dim levelElem As Element = Nothing

        Dim classLevel As New ElementClassFilter(GetType(Level))
        Dim levelClassCollector As New FilteredElementCollector(revitApp.ActiveUIDocument.Document)
        Dim elements As ICollection = levelClassCollector.OfClass(GetType(Level)).ToElements()

        ' There is no early exit, so if several levels share LvlName the last one in collector
        ' order is returned. This differs from GetLevel, which returns the first.
        For Each element As Element In elements
            Dim level As Element = element

            If TypeOf level Is Level Then
                If element.Name = LvlName Then
                    levelElem = level
                End If
            End If
        Next
        levelElemRet = levelElem
        Return levelElemRet
    End Function

    ''' <summary>
    ''' Finds a definition by name in defGroup or creates an external one with the spec defType. The
    ''' result is Nothing when creation throws, so callers must check for Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsDefinition(defGroup As DefinitionGroup, defType As ForgeTypeId,
                                                             defName As String, visible As Boolean) As Definition

        ' get the right definition by name from the group.

        Dim def As Definition = defGroup.Definitions.[Item](defName)

        ' If the definition is not in the group, add it.
        If def Is Nothing Then
            ' Create new definition
            Try
                ' Creation options carry the name and the ForgeTypeId that sets the parameter's
                ' data type.
                Dim defOpt As ExternalDefinitionCreationOptions = New ExternalDefinitionCreationOptions(defName, defType)
                def = defGroup.Definitions.Create(defOpt)
            Catch
                ' Any creation error is turned into a Nothing result.
                def = Nothing
            End Try
        End If

        Return def
    End Function

    ''' <summary>
    ''' Returns the named group from the shared parameter file, creating it when absent, or Nothing
    ''' when creation throws.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsGroup(sharedParametersFile As DefinitionFile, groupName As String) As DefinitionGroup

        ' get the family parameter group (i.e. tab) with the right name

        Dim group As DefinitionGroup = sharedParametersFile.Groups.[Item](groupName)

        ' If the group is not in the file, create it.
        If group Is Nothing Then
            Try
                ' Groups.Create adds the group to the definition file that was passed in.
                group = sharedParametersFile.Groups.Create(groupName)
            Catch
                group = Nothing
            End Try
        End If

        Return group
    End Function

    ''' <summary>
    ''' Turns any parameter value into text by switching on its storage type.
    ''' </summary>
    Public Shared Function GetParamAsString(param As Parameter) As String

        Select Case param.StorageType


            Case StorageType.Double

                ' AsDouble gives the value in Revit internal units, and ToString formats it with
                ' the current culture.
                Return param.AsDouble.ToString
            Case StorageType.Integer

                Return param.AsInteger.ToString
            Case StorageType.String

                ' AsString can be Nothing, so callers should be ready for a Nothing result.
                Return param.AsString
            Case StorageType.ElementId

                ' ElementId values are returned as the id's text form, not as the name of the
                ' element it points to.
                Return param.AsElementId.ToString
            Case StorageType.None

                ' Parameters with no storage type return one fixed text from the table, and any
                ' other storage type returns a different one.
                Return EncodedStringTable.б()
            Case Else

                Return EncodedStringTable.в()
        End Select

        '  return Unknown for upwards compatibility (future StorageType)
    End Function


    ' Revit default StorageType
    Public Shared Function GetParamStorageType(param As Parameter) As StorageType
        ' Each of the four known storage types maps to itself, and anything else becomes None.
        Select Case param.StorageType

            Case StorageType.Double

                Return StorageType.Double
            Case StorageType.Integer

                Return StorageType.Integer
            Case StorageType.String

                Return StorageType.String
            Case StorageType.ElementId

                Return StorageType.ElementId
            Case StorageType.None

                Return StorageType.None
            Case Else

                Return StorageType.None
        End Select

    End Function

    Public Shared Function GetSharedParamsFile(revitApp As UIApplication) As DefinitionFile

        ' std path: (Win 8: C:\Users\Username\AppData\Local\Autodesk\Revit\AddIns\2013\Shared Parameters.txt)
        ' Win 7, 10: C:\Users\Username\AppData\Roaming


        Dim originalFile As String = String.Empty

        ' The configured file name is read first; if that read throws, a message box is shown and
        ' Nothing is returned before any attempt to open the file.
        Try
            ' Access current shared parameters file (this is where the def file gets saved to, i.e. the path in revit's settings)
            originalFile = revitApp.Application.SharedParametersFilename
        Catch
            MsgBox(EncodedStringTable.Я())
            Return Nothing
        End Try

        Try
            ' Open the shared parameters file.
            Dim file As DefinitionFile = revitApp.Application.OpenSharedParameterFile()
            Return file
        Catch
            MsgBox(EncodedStringTable.а())
            Return Nothing
        End Try

    End Function

    ' Duplicate the material under a new name
    Public Shared Function SetMaterial(material As Material, materialName As String) As Boolean
        Dim bOK As Boolean = False
        ' Duplicate adds a new material to the document, so the call has to be inside an open
        ' transaction.
        Dim newMat As Material = material.Duplicate(materialName)

        If newMat Is Nothing Then
            Return bOK
        End If

        ' True only when Duplicate returned a material.
        bOK = True
        Return bOK
    End Function


    Public Shared Function SharedParamGUID(revitApp As UIApplication, defGroup As String, defName As String) As Guid

        ' Guid.Empty is the result whenever the lookup chain fails, so callers test for it instead
        ' of catching errors.
        Dim guid_ As Guid = Guid.Empty

        ' Access current shared parameters file (this is where the def file gets saved to, i.e. the path from revit's settings)

        Try

            ' A missing file, group or definition, or a definition that is not external, all throw
            ' inside this Try and are swallowed.
            Dim sharedParamFile As DefinitionFile = revitApp.Application.OpenSharedParameterFile()

            ' get the parameters group with defGroup name
            Dim groupDef As DefinitionGroup = sharedParamFile.Groups(defGroup)

            ' get the parameters definition with defName name
            Dim definition As Definition = groupDef.Definitions(defName)

            ' we get the parameters definition as external definition to access guid
            Dim def As ExternalDefinition = DirectCast(definition, ExternalDefinition)
            guid_ = def.GUID
        Catch
        End Try

        Return guid_
    End Function

    ''' <summary>
    ''' Writes a number to one parameter. It skips a Nothing or read-only parameter and, when
    ''' ZeroCheck is set, any value at or below zero. Example: with ZeroCheck True and 0 nothing is
    ''' written; with ZeroCheck False, -5 is written.
    ''' </summary>
    Public Shared Sub SetParameter_Number(ByVal HashiraParam As Parameter, ByVal DoubleValue As Double, ByVal ZeroCheck As Boolean)

        If HashiraParam Is Nothing OrElse HashiraParam.IsReadOnly Then
            Return
        End If

        If ZeroCheck Then
            If DoubleValue <= 0.0 Then
                Return
            End If
        End If

        ' change lengths from mm to inches
        If HashiraParam.Definition.GetDataType = SpecTypeId.Length Then
            ' Only parameters whose data type is the Length spec are converted; every other
            ' numeric type receives DoubleValue unchanged.
            DoubleValue = ConvertTool.mm2inch(DoubleValue)
        End If

        ' Text-stored parameters get the number's ToString text.
        If HashiraParam.StorageType = StorageType.String Then
            If HashiraParam.Set(DoubleValue.ToString) = False Then
                ' The log line holds the parameter name and the value after any conversion.
                Convertlog.Log.wm(EncodedStringTable.Ы() + HashiraParam.Definition.Name + EncodedStringTable.Ь() + DoubleValue.ToString)
            End If
        Else
            If HashiraParam.Set(DoubleValue) = False Then
                Convertlog.Log.wm(EncodedStringTable.Ы() + HashiraParam.Definition.Name + EncodedStringTable.Ь() + DoubleValue.ToString)
            End If
        End If
    End Sub

    'Templateファミリのインスタンスパラメータ設定

    Public Shared Sub SetParameter_String(ByVal HashiraParam As Parameter, ByVal StrValue As String)

        If HashiraParam Is Nothing OrElse HashiraParam.IsReadOnly Then
            Return
        End If

        If (HashiraParam.Set(StrValue) = False) Then
            Convertlog.Log.wm(EncodedStringTable.Ы() + HashiraParam.Definition.Name + EncodedStringTable.Ь() + StrValue)
        End If
    End Sub

    ''' <summary>
    ''' Like SetParameter_Number, but the value can fan out to several parameters on both the symbol
    ''' and the instance.
    ''' </summary>
    Public Shared Sub SetParameter_Number3(ByVal nSymb As FamilySymbol, ByVal FIns As FamilyInstance, ByVal TALTANORParamName As String,
                                           ByVal DoubleValue As Double, ByVal ZeroCheck As Boolean, TALTANORFamName As String)
        Dim i As Integer
        Dim j As Integer
        Dim DoubleValue2 As Double
        Dim TALTANORParams() As String
        ' When Commons.MappingReady is True the given name is used as is; otherwise the text
        ' Commons.MapParamName returns for the family and name is split on commas. Example:
        ' "Width, B" gives two targets.
        If (Commons.MappingReady) Then
            TALTANORParams = {TALTANORParamName}
        Else
            TALTANORParams = Commons.MapParamName(TALTANORFamName, TALTANORParamName).Split(","c) ' Make a list
        End If

        Dim Param As Parameter

        For i = 0 To TALTANORParams.Count - 1

            ' The Trim turns " B" into "B", so the spaces after commas do not spoil the lookup.
            TALTANORParams(i) = TALTANORParams(i).Trim

            ' Empty entries, such as those left by a trailing comma, are skipped.
            If TALTANORParams(i) = "" Then Continue For
            ' j = 0 tries the symbol (type) parameter and j = 1 the instance parameter. Both are
            ' written when both exist, and a Nothing owner only skips its own pass.
            For j = 0 To 1
                If j = 0 Then
                    If nSymb Is Nothing Then Continue For
                    Param = nSymb.LookupParameter(TALTANORParams(i))
                Else
                    If FIns Is Nothing Then Continue For
                    Param = FIns.LookupParameter(TALTANORParams(i))
                End If

                If Param Is Nothing OrElse Param.IsReadOnly Then
                    Continue For
                End If

                ' The zero check is repeated for each target but depends only on DoubleValue, so
                ' it either skips every target or none.
                If ZeroCheck Then
                    If DoubleValue <= 0.0 Then
                        Continue For
                    End If
                End If

                ' change to Inches for lengths
                If Param.Definition.GetDataType = SpecTypeId.Length Then
                    ' The converted value goes into DoubleValue2, so DoubleValue is never
                    ' converted twice when several length targets are written.
                    DoubleValue2 = ConvertTool.mm2inch(DoubleValue)
                Else
                    DoubleValue2 = DoubleValue
                End If

                ' Text-stored targets get the converted number's text.
                If Param.StorageType = StorageType.String Then
                    If Param.Set(DoubleValue2.ToString) = False Then
                        Convertlog.Log.wm(EncodedStringTable.Ы() + Param.Definition.Name + EncodedStringTable.Ь() + DoubleValue2.ToString)
                    End If
                Else
                    If Param.Set(DoubleValue2) = False Then
                        Convertlog.Log.wm(EncodedStringTable.Ы() + Param.Definition.Name + EncodedStringTable.Ь() + DoubleValue2.ToString)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Text counterpart of SetParameter_Number3: the same name resolution and the same
    ''' symbol-then-instance order, with no conversion or zero check.
    ''' </summary>
    Public Shared Sub SetParameter_String3(ByVal nSymb As FamilySymbol, ByVal FIns As FamilyInstance, ByVal TALTANORParamName As String,
                                           ByVal StrValue As String, TALTANORFamName As String)

        Dim i As Integer
        Dim j As Integer
        'ファミリ名がSSCFamNameで，そのパラメータ名がSSCParamNameのRevitのパラメータ名をSSC_SIRCADPRMLISTテーブルから取得，
        ' ,で分離 ロジックは関数内にあり。 .Countの実体 ////  パラメータリストとパラメータの数を取得
        Dim TALTANORParams() As String
        If (Commons.MappingReady) Then
            TALTANORParams = {TALTANORParamName}
        Else
            TALTANORParams = Commons.MapParamName(TALTANORFamName, TALTANORParamName).Split(","c) ' Make a list
        End If

        Dim Param As Parameter

        For i = 0 To TALTANORParams.Count - 1

            TALTANORParams(i) = TALTANORParams(i).Trim

            If TALTANORParams(i) = "" Then Continue For
            For j = 0 To 1
                If j = 0 Then
                    If nSymb Is Nothing Then Continue For
                    Param = nSymb.LookupParameter(TALTANORParams(i))
                Else
                    If FIns Is Nothing Then Continue For
                    Param = FIns.LookupParameter(TALTANORParams(i))    ' インスタンス パラメータリストから，パラメータ名一致を探す
                End If

                If Param Is Nothing OrElse Param.IsReadOnly Then Continue For  ' 空，もしくは読み取り専用なら
                If (Param.Set(StrValue) = False) Then  ' 設定
                    Convertlog.Log.wm(EncodedStringTable.Ы() + Param.Definition.Name + EncodedStringTable.Ь() + StrValue)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes a dimension value, choosing the form by the target's storage type. Text is the prefix
    ''' plus the number, so prf "D" and 25 give "D25"; an integer target gets CInt of the value; a
    ''' double target gets the raw value with no length conversion.
    ''' </summary>
    Friend Shared Sub SetDimensionParameter(nSymb As FamilySymbol, FIns As FamilyInstance, TALTANORParamName As String, TALTANORFamName As String, DoubleValue As Double, Optional prf As String = "D")
        Dim i As Integer
        Dim j As Integer

        Dim TALTANORParams() As String
        If (Commons.MappingReady) Then
            TALTANORParams = {TALTANORParamName}
        Else
            TALTANORParams = Commons.MapParamName(TALTANORFamName, TALTANORParamName).Split(","c)
        End If

        Dim strValule = prf & DoubleValue.ToString
        ' A value at or below zero writes empty text to text targets, but integer and double
        ' targets still receive the number itself.
        If DoubleValue <= 0.0 Then strValule = ""

        Dim Param As Parameter
        For i = 0 To TALTANORParams.Count - 1

            TALTANORParams(i) = TALTANORParams(i).Trim

            If TALTANORParams(i) = "" Then Continue For
            For j = 0 To 1
                If j = 0 Then
                    If nSymb Is Nothing Then Continue For
                    Param = nSymb.LookupParameter(TALTANORParams(i))
                Else
                    If FIns Is Nothing Then Continue For
                    Param = FIns.LookupParameter(TALTANORParams(i))
                End If

                If Param Is Nothing OrElse Param.IsReadOnly Then
                    Continue For
                End If

                Dim ok = False
                Select Case Param.StorageType
                    Case StorageType.String
                        ok = Param.Set(strValule)
                    Case StorageType.Integer
                        ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4. A value
                        ' beyond the Integer range throws.
                        ok = Param.Set(CInt(DoubleValue))
                    Case StorageType.Double
                        ok = Param.Set(DoubleValue)
                End Select
                ' ElementId or None targets never run a Set, so ok stays False and a warning is
                ' logged for them.
                If ok = False Then
                    ' The log shows the prefixed text even when a numeric value was written.
                    Convertlog.Log.wm(EncodedStringTable.Ы() + Param.Definition.Name + EncodedStringTable.Ь() + strValule)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Splits StrValue into a prefix and a number using two patterns from the table, then hands
    ''' both to SetDimensionParameter.
    ''' </summary>
    Friend Shared Sub SetDimensionParameterFromText(nSymb As FamilySymbol, FIns As FamilyInstance, TALTANORParamName As String, TALTANORFamName As String, StrValue As String)
        'ファミリ名がSSCFamNameで，そのパラメータ名がSSCParamNameのRevitのパラメータ名をSSC_SIRCADPRMLISTテーブルから取得，
        ' ,で分離 ロジックは関数内にあり。 .Countの実体 ////  パラメータリストとパラメータの数を取得

        Dim m0 = Text.RegularExpressions.Regex.Match(StrValue, EncodedStringTable.Э())
        ' A failed match gives an empty Value, so a missing prefix becomes an empty string.
        Dim m1 = Text.RegularExpressions.Regex.Match(StrValue, EncodedStringTable.Ю())
        Dim v = 0.0
        ' If parsing fails, v stays 0.0, and SetDimensionParameter then writes empty text to text
        ' targets and 0 to numeric ones. TryParse follows the current culture.
        Double.TryParse(m1.Value, v)
        Dim pre = m0.Value
        SetDimensionParameter(nSymb, FIns, TALTANORParamName, TALTANORFamName, v, pre)

    End Sub

    ''' <summary>
    ''' Sets a material to mapped parameters: by ElementId for material-typed targets, and as text
    ''' for any other target.
    ''' </summary>
    Public Shared Sub SetParameter_Material(ByVal nSymb As FamilySymbol, ByVal FIns As FamilyInstance, ByVal TALTANORParamName As String, ByVal StrValue As String, TALTANORFamName As String)

        ' A Nothing or empty name returns before any lookup or write.
        If StrValue Is Nothing OrElse StrValue = "" Then
            Return
        End If

        Dim i As Integer
        Dim j As Integer
        Dim TALTANORParams() As String
        If (Commons.MappingReady) Then
            TALTANORParams = {TALTANORParamName}
        Else
            TALTANORParams = Commons.MapParamName(TALTANORFamName, TALTANORParamName).Split(","c)
        End If

        Dim Param As Parameter

        ' Materials are searched in the active document of RevitCommandData.Application, whichever
        ' document holds nSymb or FIns.
        Dim app As UIApplication = RevitData.RevitCommandData.Application
        Dim document As Document = app.ActiveUIDocument.Document

        Dim collector As New FilteredElementCollector(app.ActiveUIDocument.Document)
        Dim ecf As New ElementCategoryFilter(BuiltInCategory.OST_Materials)
        ' The category filter keeps material-category elements, and OfType(Of Material) casts
        ' them.
        Dim materials As List(Of Material) = collector.WherePasses(ecf).ToElements.OfType(Of Material).ToList
        ' The match ignores case by comparing ToUpper forms, and the first material in the list
        ' wins. When none matches, the ?. chain leaves MaterialT Nothing.
        Dim MaterialT As ElementId = materials?.Find(
       Function(x) x.Name.ToUpper = StrValue.ToUpper)?.Id

        For i = 0 To TALTANORParams.Count - 1

            TALTANORParams(i) = TALTANORParams(i).Trim

            If TALTANORParams(i) = "" Then Continue For
            For j = 0 To 1
                If j = 0 Then
                    If nSymb Is Nothing Then Continue For
                    Param = nSymb.LookupParameter(TALTANORParams(i))
                Else
                    If FIns Is Nothing Then Continue For
                    Param = FIns.LookupParameter(TALTANORParams(i))
                End If

                If Param Is Nothing OrElse Param.IsReadOnly Then Continue For  ' If not found or read-only

                ' Set the parameters

                If Param.StorageType = StorageType.ElementId Then      'Material
                    If MaterialT IsNot Nothing Then
                        Param.Set(MaterialT)
                    End If
                Else
                    ' Any other storage type gets the material name as text.
                    If Param.Set(StrValue) = False Then
                        Convertlog.Log.wm(EncodedStringTable.Ы() + Param.Definition.Name + EncodedStringTable.Ь() + StrValue)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' con_index is a position in m_concretes as last filled by GetAllMaterial. A negative value
    ''' returns at once, and a value at or past the list's Count throws.
    ''' </summary>
    Public Shared Sub SetParameter_Conc(ByVal FIns As FamilyInstance, ByVal con_index As Integer)

        If (con_index < 0) Then Return
        Dim mp As MaterialMap = m_concretes(con_index)
        Dim MaterialT As ElementId = mp.Material.Id()

        Dim j As Integer
        Dim Param As Parameter

        ' Here the instance is tried first and its type (FIns.Symbol) second, the reverse of the
        ' mapped setters. Either can be skipped if it is missing or read-only.
        For j = 0 To 1
            If j = 0 Then
                Param = FIns.Parameter(BuiltInParameter.STRUCTURAL_MATERIAL_PARAM)
            Else
                Param = FIns.Symbol.Parameter(BuiltInParameter.STRUCTURAL_MATERIAL_PARAM)
            End If

            If Param Is Nothing OrElse Param.IsReadOnly Then
                Continue For
            End If

            ' Set the parameters

            If Param IsNot Nothing Then
                ' An exception from Set is caught and goes no further, so one failed write does
                ' not stop the type's write.
                Try
                    Param.Set(MaterialT)
                Catch ex As Exception
                    Dim v1 = ex.ToString
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as SetParameter_Conc, but the index is a position in m_steels.
    ''' </summary>
    Public Shared Sub SetParameter_Steel(ByVal FIns As FamilyInstance, ByVal steel_index As Integer)
        If (steel_index < 0) Then Return
        Dim mp As MaterialMap = m_steels(steel_index)
        Dim MaterialT As ElementId = mp.Material.Id()

        Dim j As Integer
        Dim Param As Parameter

        For j = 0 To 1
            If j = 0 Then
                Param = FIns.Parameter(BuiltInParameter.STRUCTURAL_MATERIAL_PARAM)
            Else
                Param = FIns.Symbol.Parameter(BuiltInParameter.STRUCTURAL_MATERIAL_PARAM)
            End If

            If Param Is Nothing OrElse Param.IsReadOnly Then
                Continue For
            End If

            ' Set the parameters

            If Param IsNot Nothing Then
                Try
                    ' An exception from Set is caught and neither rethrown nor logged.
                    Param.Set(MaterialT)
                Catch ex As Exception
                    Dim v1 = ex.ToString
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets only the type's structural material from m_steels, with no instance write. A negative
    ''' index returns at once.
    ''' </summary>
    Public Shared Sub SetParameter_Steel2(ByVal fSym As FamilySymbol, ByVal steel_index As Integer)
        If (steel_index < 0) Then Return
        Dim mp As MaterialMap = m_steels(steel_index)
        Dim MaterialT As ElementId = mp.Material.Id()

        Dim Param As Parameter
        Param = fSym.Parameter(BuiltInParameter.STRUCTURAL_MATERIAL_PARAM)
        ' A missing or read-only parameter ends the call before any write.
        If Param Is Nothing OrElse Param.IsReadOnly Then
            Return
        End If

        ' Set the parameters
        If Param IsNot Nothing Then
            ' An exception from Set is caught and goes no further.
            Try
                Param.Set(MaterialT)
            Catch ex As Exception
                Dim v1 = ex.ToString
            End Try
        End If

    End Sub

End Class
