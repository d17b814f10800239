' Ranks elements for geometry-join handling, reorders joins in the active document from those
' ranks, loads the document's rebar cover types, and registers a set of shared parameters.
' GetJoinRank turns each element into a code: 1 or 2 for family instances of three categories, 5
' or 6 for non-family elements of two others, 0 for everything else. RefreshJoinOrders pairs each
' rank 1 or 2 instance with its joined rank 5 or 6 elements, using CanCutJoin and SwitchJoin so
' that the instance cuts. CreateSharedParameters points the session at a shared parameter file and
' calls EnsureSharedParameter once per definition, binding each definition to one of three
' category sets. Every method takes its document from RevitData.RevitCommandData. The methods that
' change the document need the open transaction that the Revit API requires for such changes.
Imports velho = Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits Form

    ''' <summary>
    ''' Returns 0 when the element is not ranked. A family instance gets 1 when its category name
    ''' matches either of the first two decoded names. It gets 2 when its category matches the third
    ''' name and a named parameter shows one of four accepted values. A non-family element gets 5 or
    ''' 6 by category. The element and its Category must be non-null.
    ''' </summary>
    Friend Shared Function GetJoinRank(ByVal elm As velho.Element) As Integer
        Dim ret As Boolean = True
        Dim retCode As Integer = 0
        Dim fi As velho.FamilyInstance

        ' TryCast gives Nothing for any element that is not a family instance, which sends it to
        ' the 5/6 branch below.
        fi = TryCast(elm, velho.FamilyInstance)
        If fi Is Nothing Then
            ret = False
        End If

        If ret = True Then
            Dim elmSybolStr As String = fi.Symbol.FamilyName
            ' Categories are matched by their exact name text, so a category whose name differs
            ' from the decoded string gets rank 0.
            Select Case elm.Category.Name
                Case EncodedStringTable.bxl()
                    retCode = 1
                    Exit Select

                Case EncodedStringTable.DecodeText139()

                    retCode = 1
                    Exit Select

                Case EncodedStringTable.bxm()
                    ' LookupParameter finds the parameter by name. When the element has no such
                    ' parameter, psa1 stays Nothing and the rank stays 0.
                    Dim psa1 As velho.Parameter = elm.LookupParameter(EncodedStringTable.bxn())
                    Dim paraStr1 As String = Nothing
                    If psa1 IsNot Nothing Then
                        ' AsValueString compares the parameter's display-formatted text, not its
                        ' raw stored value.
                        paraStr1 = psa1.AsValueString
                    End If
                    If paraStr1 IsNot Nothing Then
                        ' Four accepted texts give rank 2. Any other text, or a missing value,
                        ' leaves retCode at 0 even though the category matched.
                        If paraStr1 = EncodedStringTable.DecodeText140() OrElse paraStr1 = EncodedStringTable.DecodeText141() OrElse paraStr1 = EncodedStringTable.bxo() Then
                            retCode = 2
                        Else
                            If paraStr1 = EncodedStringTable.bxp() Then
                                retCode = 2
                            End If
                        End If

                    End If
                Case Else
                    Exit Select
            End Select
            Return retCode
        Else
            ' For example, a non-family element whose category name equals DecodeText143 returns
            ' 5, and one matching DecodeText144 returns 6. These two names are the categories that
            ' CreateSharedParameters binds parameters to.
            Select Case elm.Category.Name
                Case EncodedStringTable.DecodeText143()
                    retCode = 5
                Case EncodedStringTable.DecodeText144()
                    retCode = 6
                Case Else
                    Exit Select
            End Select
            Return retCode
        End If
    End Function

    ''' <summary>
    ''' Answers whether elm is the cutting element in its join with elm1. When the first query
    ''' throws, the arguments are swapped, so a True from the fallback means elm1 is the cutter. The
    ''' method returns False only when both queries throw. The sybolStr argument does not affect the
    ''' result.
    ''' </summary>
    Friend Shared Function CanCutJoin(ByVal elm As velho.Element, ByVal elm1 As velho.Element, ByVal sybolStr As String) As Boolean

        Dim ret As Boolean

        Dim uiApp As UIApplication
        ' The document comes from the shared command data, not from the elements, so both elements
        ' must belong to the active document.
        uiApp = RevitData.RevitCommandData.Application
        Dim doc As velho.Document = uiApp.ActiveUIDocument.Document
        Try
            Dim bool1 As Boolean = velho.JoinGeometryUtils.IsCuttingElementInJoin(doc, elm, elm1)
            ret = bool1
            Return ret

        Catch ex As Exception
            Try
                Dim bool As Boolean = velho.JoinGeometryUtils.IsCuttingElementInJoin(doc, elm1, elm)
                ret = bool
                Return ret
            Catch ex1 As Exception
                ret = False
                Return ret
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Swaps which element cuts the other in an existing join. If the call with elm first throws,
    ''' it is repeated with elm1 first. The method returns False only when both orders throw, and
    ''' then nothing is regenerated.
    ''' </summary>
    Friend Shared Function SwitchJoin(ByVal elm As velho.Element, ByVal elm1 As velho.Element, ByVal sybolStr As String) As Boolean

        Dim uiApp As UIApplication
        uiApp = RevitData.RevitCommandData.Application
        Dim doc As velho.Document = uiApp.ActiveUIDocument.Document
        Try
            velho.JoinGeometryUtils.SwitchJoinOrder(doc, elm, elm1)
        Catch ex As Exception
            Try
                velho.JoinGeometryUtils.SwitchJoinOrder(doc, elm1, elm)
            Catch ex1 As Exception
                Return False
            End Try
        End Try
        ' Regenerating after each successful switch updates the model before RefreshJoinOrders
        ' queries the next joined pair.
        doc.Regenerate()
        Return True

    End Function

    ''' <summary>
    ''' Visits every family instance in the active document. For each instance ranked 1 or 2, it
    ''' checks every joined element ranked 5 or 6, and when that element currently cuts the instance
    ''' it switches the join, so the instance becomes the cutter. Any exception stops the whole
    ''' pass, shows its text and returns False. Switches made before the failure stay in the
    ''' document.
    ''' </summary>
    Friend Shared Function RefreshJoinOrders() As Boolean
        Dim ret As Boolean = True
        Dim elmSybolStr As String = ""
        Dim fi1 As velho.FamilyInstance = Nothing
        Dim elmID As velho.ElementId
        Dim elm1 As velho.Element
        Dim idColl As ICollection(Of velho.ElementId)

        Dim uiApp As UIApplication
        uiApp = RevitData.RevitCommandData.Application
        Dim doc As velho.Document = uiApp.ActiveUIDocument.Document


        Try

            ' The AND filter wraps a single class filter, so it passes exactly the family
            ' instances.
            Dim fc As New velho.FilteredElementCollector(doc)
            Dim lFilters As New List(Of velho.ElementFilter)
            Dim effilter1 As New velho.ElementClassFilter(GetType(velho.FamilyInstance))
            lFilters.Add(effilter1)
            Dim andfilter As velho.ElementFilter
            andfilter = New velho.LogicalAndFilter(lFilters)
            Dim myList As IList(Of velho.Element) = New List(Of velho.Element)
            ' ToElements takes a snapshot list, so the joins changed inside the loop do not affect
            ' the set of elements being visited.
            myList = fc.WherePasses(andfilter).ToElements

            For Each elm As velho.Element In myList

                ' The class filter already guarantees a family instance here. This check only
                ' guards the cast.
                fi1 = TryCast(elm, velho.FamilyInstance)
                If fi1 Is Nothing Then
                    Continue For
                End If
                elmSybolStr = fi1.Symbol.FamilyName
                Dim ret1 As Integer = GetJoinRank(elm)

                ' Rank 0 elements have nothing to reorder. Ranks 5 and 6 cannot occur here,
                ' because GetJoinRank gives them only to non-family elements.
                If ret1 = 0 Then
                    Continue For
                End If

                elmID = Nothing
                ' GetJoinedElements lists the ids of every element whose geometry is joined to
                ' elm. The list is read once, before any switch for this instance.
                idColl = velho.JoinGeometryUtils.GetJoinedElements(doc, elm) 'element id
                Dim ct As Integer = 0

                ' Rank 1 and rank 2 instances get the same treatment from two identical loops.
                ' Changing one loop without the other makes the two ranks behave differently.
                If ret1 = 1 Then

                    For Each joinedId As velho.ElementId In idColl

                        ' GetElement can return Nothing for an id that no longer resolves. Such
                        ' ids are skipped.
                        elm1 = doc.GetElement(joinedId)
                        If elm1 Is Nothing Then
                            Continue For
                        Else
                            ct = GetJoinRank(elm1)
                            ' Joined elements of rank 5 and rank 6 are handled alike. Joined
                            ' elements of other ranks, including other family instances, are left
                            ' unchanged.
                            If ct = 5 Then

                                ' elm1 is passed first, so True normally means the joined element
                                ' is cutting the instance. That is the case the switch reverses.
                                ' For example, a rank 1 instance joined to a rank 5 element that
                                ' cuts it ends up cutting that element.
                                Dim ret2 As Boolean = CanCutJoin(elm1, elm, elmSybolStr)
                                If ret2 = True Then
                                    Dim ret1x As Boolean = SwitchJoin(elm1, elm, elmSybolStr)
                                End If

                            ElseIf ct = 6 Then

                                Dim ret2 As Boolean = CanCutJoin(elm1, elm, elmSybolStr)
                                If ret2 = True Then
                                    Dim ret1x As Boolean = SwitchJoin(elm1, elm, elmSybolStr)
                                End If
                            End If
                        End If
                    Next

                ElseIf ret1 = 2 Then

                    For Each joinedId As velho.ElementId In idColl

                        elm1 = doc.GetElement(joinedId)
                        If elm1 Is Nothing Then
                            Continue For
                        Else
                            ct = GetJoinRank(elm1)
                            If ct = 5 Then

                                Dim ret2 As Boolean = CanCutJoin(elm1, elm, elmSybolStr)
                                If ret2 = True Then
                                    Dim ret1x As Boolean = SwitchJoin(elm1, elm, elmSybolStr)
                                End If

                            ElseIf ct = 6 Then

                                Dim ret2 As Boolean = CanCutJoin(elm1, elm, elmSybolStr)
                                If ret2 = True Then
                                    Dim ret1x As Boolean = SwitchJoin(elm1, elm, elmSybolStr)
                                End If
                            End If
                        End If
                    Next
                Else

                End If


            Next
            ' A last regeneration brings the document up to date after all switches, including
            ' when no switch happened.
            doc.Regenerate()

        Catch ex As Exception
            ' The full exception text, stack trace included, is shown to the user.
            MessageBox.Show(ex.ToString)
            ret = False
        End Try


        Return ret
    End Function


    ''' <summary>
    ''' Replaces RevitData.rctSet with a new list holding every rebar cover type in the active
    ''' document. Any list from an earlier call is dropped, and a document with no cover types
    ''' leaves an empty list.
    ''' </summary>
    Private Shared Sub LoadRebarCoverTypes()
        Dim uiApp As UIApplication
        uiApp = RevitData.RevitCommandData.Application
        Dim doc As velho.Document = uiApp.ActiveUIDocument.Document

        Dim cls1 As New velho.ElementClassFilter(GetType(velho.Structure.RebarCoverType))

        Dim rw As New velho.FilteredElementCollector(uiApp.ActiveUIDocument.Document)
        ' WherePasses narrows the collector itself, so iterating rw afterwards yields only
        ' elements that pass the class filter.
        rw.WherePasses(cls1)
        RevitData.rctSet = New List(Of velho.Structure.RebarCoverType)

        For Each element As velho.Element In rw
            Dim rct As velho.Structure.RebarCoverType = TryCast(element, velho.Structure.RebarCoverType)
            ' The filter already restricts the class. This guard only protects the cast.
            If rct Is Nothing Then
                Continue For
            End If
            RevitData.rctSet.Add(rct)
        Next

    End Sub

    ''' <summary>
    ''' Makes sure a definition with this name exists in the group, then binds it to the document.
    ''' It can be called any number of times for the same name: the definition is created only once,
    ''' and later calls replace the binding.
    ''' </summary>
    Private Shared Sub EnsureSharedParameter(ByVal doc As velho.Document, ByVal Name As String, ByVal specType As velho.ForgeTypeId, ByVal MyGroup As velho.DefinitionGroup, ByVal binding As velho.Binding, ByVal clas As velho.BuiltInParameterGroup)

        ' A definition that already exists keeps its original spec type, even when specType
        ' differs from it.
        If MyGroup.Definitions.Item(Name) Is Nothing Then
            Dim optx1 As New velho.ExternalDefinitionCreationOptions(Name, specType)

            MyGroup.Definitions.Create(optx1)
        End If

        Dim myDef As velho.Definitions
        myDef = MyGroup.Definitions
        Dim myDef1 As velho.Definition
        ' The definition is read back by name, so it covers both the new and the existing case.
        myDef1 = myDef(Name)

        ' Item returns Nothing when the definition is not bound yet. ReInsert replaces an existing
        ' binding, so the category set and group from the latest call are the ones that apply.
        If doc.ParameterBindings.Item(myDef1) Is Nothing Then
            doc.ParameterBindings.Insert(myDef1, binding, clas)
        Else
            doc.ParameterBindings.ReInsert(myDef1, binding, clas)
        End If

    End Sub

    ''' <summary>
    ''' Sets up the shared parameter file, then defines and binds parameters in one group, using
    ''' three category sets in turn. Because EnsureSharedParameter skips existing definitions and
    ''' rebinds existing ones, running this again leaves the same result.
    ''' </summary>
    Private Shared Sub CreateSharedParameters()
        Dim uiApp As UIApplication
        uiApp = RevitData.RevitCommandData.Application
        Dim doc As velho.Document = uiApp.ActiveUIDocument.Document

        Dim version1 As String = EncodedStringTable.bxi() + (2023).ToString() + EncodedStringTable.bxj()

        ' The file is placed in the parent folder of the assembly's folder. For an assembly in
        ' folder X\Y, the file goes in X.
        version1 = My.Application.Info.DirectoryPath
        version1 = My.Computer.FileSystem.GetParentPath(version1)

        ' The separator string is appended only when the path does not already end with that
        ' character, so it is never doubled.
        If Strings.Right(version1, 1) <> EncodedStringTable.DecodeAt1072Len2() Then
            version1 = version1 & EncodedStringTable.DecodeAt1072Len2()
        End If

        version1 = version1 & EncodedStringTable.bxk()

        ' An empty file is created when none exists, so that opening the shared parameter file has
        ' a file to read.
        If System.IO.File.Exists(version1) = False Then
            Dim fss As System.IO.FileStream = System.IO.File.Create(version1)
            fss.Close()
        End If

        ' This setting applies to the whole application session, not just this document. Other
        ' shared-parameter work in the session uses this file from now on.
        doc.Application.SharedParametersFilename = version1
        ' When the flag equals 1, the file path is set but no definitions are created or bound.
        If SCNPCheck.QuavoniaFlag = 1 Then
            Return
        End If

        Dim myFile As velho.DefinitionFile = doc.Application.OpenSharedParameterFile()
        Dim myDefinitionGroups As velho.DefinitionGroups = myFile.Groups
        Dim myGroup As velho.DefinitionGroup = Nothing

        Dim groupe As String = EncodedStringTable.DecodeText273()
        Dim myCat As velho.Category = Nothing

        Dim catst As velho.CategorySet = Nothing

        Dim instBind As velho.Binding = Nothing
        Dim typeBind As velho.Binding = Nothing
        Dim builtGroup1 As velho.BuiltInParameterGroup = velho.BuiltInParameterGroup.PG_STRUCTURAL
        Dim builtGroup2 As velho.BuiltInParameterGroup = velho.BuiltInParameterGroup.INVALID

        ' The group is looked up by name and created when missing. All definitions below go into
        ' this one group.
        myGroup = myDefinitionGroups.Item(groupe)

        If myGroup Is Nothing Then
            myDefinitionGroups.Create(groupe)
            myGroup = myDefinitionGroups.Item(groupe)
        End If

        ' The first category set holds both categories that GetJoinRank ranks 5 and 6.
        catst = doc.Application.Create.NewCategorySet
        myCat = doc.Settings.Categories.Item(EncodedStringTable.DecodeText143())
        catst.Insert(myCat)
        myCat = doc.Settings.Categories.Item(EncodedStringTable.DecodeText144())
        catst.Insert(myCat)


        ' All parameters below are bound as type parameters. Only the binding passed to
        ' EnsureSharedParameter affects the document.
        typeBind = doc.Application.Create.NewTypeBinding(catst)
        instBind = doc.Application.Create.NewInstanceBinding(catst)

        ' builtGroup1 places the parameter under the structural group. builtGroup2 passes INVALID
        ' as the group.
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText380(), velho.SpecTypeId.String.Text, myGroup, typeBind, builtGroup1)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText421(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup1)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText382(), velho.SpecTypeId.String.Text, myGroup, typeBind, builtGroup1)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText381(), velho.SpecTypeId.String.Text, myGroup, typeBind, builtGroup2)


        ' The second category set holds only the rank 5 category. The parameters below are bound
        ' to that category alone.
        catst = doc.Application.Create.NewCategorySet
        myCat = doc.Settings.Categories.Item(EncodedStringTable.DecodeText143())
        catst.Insert(myCat)

        typeBind = doc.Application.Create.NewTypeBinding(catst)
        instBind = doc.Application.Create.NewInstanceBinding(catst)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText422(), velho.SpecTypeId.String.Text, myGroup, typeBind, builtGroup1)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText383(), velho.SpecTypeId.String.Text, myGroup, typeBind, builtGroup1)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText384(), velho.SpecTypeId.Boolean.YesNo, myGroup, typeBind, builtGroup1)

        ' From here on, definitions mostly come in sets of three, in the order integer, integer,
        ' number, all grouped with builtGroup2.
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText423(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText424(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText425(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText426(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText427(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText428(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText429(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText430(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText431(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText432(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText433(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText434(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)


        EnsureSharedParameter(doc, EncodedStringTable.DecodeText385(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText386(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText387(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText388(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText389(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText390(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText391(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText392(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText393(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText394(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText395(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText396(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText397(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText398(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText399(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText400(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText401(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText402(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText403(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText404(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText405(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText406(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText407(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText408(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText409(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText410(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText411(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText412(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText413(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText414(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText415(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText416(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText417(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.DecodeText418(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText419(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText420(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        ' The third category set holds only the rank 6 category.
        catst = doc.Application.Create.NewCategorySet
        myCat = doc.Settings.Categories.Item(EncodedStringTable.DecodeText144())
        catst.Insert(myCat)

        typeBind = doc.Application.Create.NewTypeBinding(catst)
        instBind = doc.Application.Create.NewInstanceBinding(catst)

        ' These first two parameters are numbers in the structural group. They are followed by
        ' integer/integer/number triples like those of the previous category.
        EnsureSharedParameter(doc, EncodedStringTable.DecodeText490(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup1)
        EnsureSharedParameter(doc, EncodedStringTable.Decode26026_16(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup1)

        EnsureSharedParameter(doc, EncodedStringTable.Decode25862_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode25752_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode25656_24(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode25468_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode25344_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.Decode25238_24(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.Decode25038_28(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode24856_28(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode24632_30(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.Decode24448_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode24298_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode24058_24(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.Decode23856_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode23702_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode23572_24(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.Decode23400_28(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode23192_28(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode23050_30(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)


        EnsureSharedParameter(doc, EncodedStringTable.Decode22694_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode22574_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode22340_24(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.Decode22138_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode21870_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode21664_24(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.Decode21414_28(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode21228_28(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode21064_30(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.Decode20850_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode20634_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode20514_24(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.Decode20374_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode20226_22(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode20090_24(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

        EnsureSharedParameter(doc, EncodedStringTable.Decode9160_28(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode19630_28(), velho.SpecTypeId.Int.Integer, myGroup, typeBind, builtGroup2)
        EnsureSharedParameter(doc, EncodedStringTable.Decode19418_30(), velho.SpecTypeId.Number, myGroup, typeBind, builtGroup2)

    End Sub
End Class
