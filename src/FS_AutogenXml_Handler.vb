''' <summary>
''' Keeps one autogen XML document in memory as an AUTOGEN object graph, reads it with LoadXml, adds
''' light classes to its regions and writes it back with SaveXml. The AUTOGEN, AUTOGENREGION,
''' AUTOGENREGIONCLASS and AUTOGENREGIONCLASSLIBRARYOBJECT types below map the REGION, CLASS and
''' LIBRARYOBJECT elements for XmlSerializer. Every edit touches only regions whose CODE is "A" or
''' "L", and each new class goes on the end of the region's CLASS array, which grows one slot at a
''' time. Neither Add method checks for duplicates, so the matching Has method tests for a marker
''' class GUID beforehand. The field starts as an empty AUTOGEN whose Items is Nothing, so LoadXml
''' has to run before any search or edit.
''' </summary>
Public Class FS_AutogenXml_Handler
    ''' <summary>
    ''' Shared by every method: LoadXml swaps in a new instance, the Add and Change methods edit it
    ''' in place, and SaveXml writes whatever it holds at that moment.
    ''' </summary>
    Private myAutogenDefaultXml As New AUTOGEN

    ''' <summary>
    ''' True when a region with CODE "A" or "L" holds a class with the GUID that
    ''' AddLightObjectMdlV405 gives its autogen_light_4 class. GUIDs are compared as exact strings.
    ''' </summary>
    Public Function HasLightObjectMdlV405() As Boolean
        For Each region As AUTOGENREGION In myAutogenDefaultXml.Items
            If region.CODE = "A" Or region.CODE = "L" Then
                For Each buildingclass As AUTOGENREGIONCLASS In region.CLASS
                    ' Stops at the first match, so the class being present in the "A" region alone
                    ' is enough, even if the "L" region lacks it.
                    If buildingclass.GUID = "63dab3d5218c41758264d7201f272023" Then
                        Return True
                    End If
                Next
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when a region with CODE "A" or "L" holds a class with the GUID of the first class
    ''' (gr_4) that AddLightObjectMdlV412 appends.
    ''' </summary>
    Public Function HasLightObjectMdlV412() As Boolean
        For Each region As AUTOGENREGION In myAutogenDefaultXml.Items
            If region.CODE = "A" Or region.CODE = "L" Then
                For Each buildingclass As AUTOGENREGIONCLASS In region.CLASS
                    ' Only the gr_4 GUID is tested; the other nineteen classes
                    ' AddLightObjectMdlV412 appends are not checked.
                    If buildingclass.GUID = "f0ce5ae9440fb8bc57884da83889e376" Then
                        Return True
                    End If
                Next
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Appends twenty classes to every "A" and "L" region, after the region's existing classes: the
    ''' gr, g, r and w groups in that order, each with suffixes 4, 6, 8, 10 and 20. A second call
    ''' adds a second set with the same GUIDs.
    ''' </summary>
    Public Sub AddLightObjectMdlV412()
        For Each region As AUTOGENREGION In myAutogenDefaultXml.Items
            If region.CODE = "A" Or region.CODE = "L" Then
                ' ReDim Preserve to the old Length adds exactly one slot: with 3 classes (indexes
                ' 0 to 2), ReDim to 3 gives 4 elements, and the new one sits at Length - 1 = 3.
                ' Each ReDim must stay paired with exactly one assignment that fills that slot.
                ReDim Preserve region.CLASS(region.CLASS.Length)

                ' The names carry trailing padding that createClass trims, so the library object
                ' is stored as "nl2000_autogen_gr_4" and the class as "CL nl2000_autogen_gr_4".
                region.CLASS(region.CLASS.Length - 1) = createClass("f0ce5ae9440fb8bc57884da83889e376", "nl2000_autogen_gr_4  ", "689521104609f053760ab69de6486e38")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("86bd4d6e4dd230bde44cc691d1eab807", "nl2000_autogen_gr_6  ", "c53f8b474e13a84742436aae24ea0a4a")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("d88ca0d2498c1efcee672886c15db996", "nl2000_autogen_gr_8  ", "853d234147a07df699908595f0492287")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("0072a76e4e52140889cf2baeadefbdc1", "nl2000_autogen_gr_10 ", "78cb9f6a4e78e9304a6f07b00fc78130")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("614496bd45aa06a643c094bbc0f6adaa", "nl2000_autogen_gr_20 ", "be1d592444b9a2049cb7b7bb636f03da")

                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("0f292a1a4009b03a2a96e8b0a05a9fbe", "nl2000_autogen_g_4   ", "b600a57f4f83d58e1ab007ad3b3fcabf")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("af212f4e46ae7decb6418f954af79ba9", "nl2000_autogen_g_6   ", "575d6f1342eb3873b924ea8989a7efe0")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("b5f2f12542a69964b47113bb5e8ae664", "nl2000_autogen_g_8   ", "46fffd164f04fe2708df85b25fbca251")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("df853a12404c25794097a4b37df6f983", "nl2000_autogen_g_10  ", "e38808de484f2851760cc7b875d45540")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("829cae3949e0b8f162c1dabf1ec236cd", "nl2000_autogen_g_20  ", "ecbc63234bb39e66eac4438cc0959c02")
                ' This ReDim opens the slot that the r_4 class below fills, not one for the g
                ' group.
                ReDim Preserve region.CLASS(region.CLASS.Length)

                region.CLASS(region.CLASS.Length - 1) = createClass("ad2856be4239914b943233bb0df15989", "nl2000_autogen_r_4   ", "8fb76fab4f0ebbdde05b4dab71347ab4")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("a01e50cf457c95e43a2786abec9c84ed", "nl2000_autogen_r_6   ", "2e85442d420a9c0ea4f769a665326cb1")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("2567d38f4f6a790377dcdea4eb096052", "nl2000_autogen_r_8   ", "5d4f63134356516f6a90859fec492396")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("352244ad4d38234ea32baea98b4c4040", "nl2000_autogen_r_10  ", "b01988aa44ad3f2544471d9267a0b4f3")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("0c24799e45b884dbf3476fbb0236c928", "nl2000_autogen_r_20  ", "1a7ee1dd4a31ec85b1a2f3b0445d529d")
                ReDim Preserve region.CLASS(region.CLASS.Length)

                region.CLASS(region.CLASS.Length - 1) = createClass("9af4c559427f0e2cff723fa14754ebbe", "nl2000_autogen_w_4   ", "385756404dac136ca8c41ab7abc1076f")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("7d08bb54463a24e4284c5a8a6d5c7c2e", "nl2000_autogen_w_6   ", "065128b14abeae979a7c30999066835a")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("cac65db246882ce4a954a4b9f9fe92a0", "nl2000_autogen_w_8   ", "97e600ca470579842ec49c90a6c52176")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("2a04e84f45a0fef03af95382e7a8e6ca", "nl2000_autogen_w_10  ", "582be4d54384d36d561fb8b68bcff9f2")
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = createClass("71ebcab44dda01bf1488aebc217aac3e", "nl2000_autogen_w_20 ", "b39234d6491115c164b9f89f3a8d231c")


            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds one class with the given class GUID, "2" for WIDTH and DEPTH, and a library object
    ''' (trimmed name plus model GUID) in LIBRARYOBJECT(0). The array is declared with upper bound
    ''' 1, so it has two elements and element 1 stays Nothing.
    ''' </summary>
    Private Function createClass(classguid As String, name As String, mdlguid As String)
        Dim myLibObject As New AUTOGENREGIONCLASSLIBRARYOBJECT
        myLibObject.NAME = name.Trim
        myLibObject.GUID = mdlguid
        Dim newClass As New AUTOGENREGIONCLASS With {.NAME = "CL " & name.Trim, .GUID = classguid, .WIDTH = "2", .DEPTH = "2", _
                                                     .LIBRARYOBJECT = New AUTOGENREGIONCLASSLIBRARYOBJECT(1) {}}
        newClass.LIBRARYOBJECT(0) = myLibObject
        Return newClass

    End Function
    ''' <summary>
    ''' For each "A" and "L" region, appends NL2000 autogen_light classes with suffixes 4, 6, 8 and
    ''' 10, and adds a light_20 class only when no existing light_10 class was converted. For
    ''' example, if region "L" already holds the light_10 class GUID, it is renamed to light_20, and
    ''' the region ends with the new 4, 6, 8 and 10 classes plus the converted one, with no second
    ''' light_20.
    ''' </summary>
    Public Sub AddLightObjectMdlV405()
        For Each region As AUTOGENREGION In myAutogenDefaultXml.Items
            If region.CODE = "A" Or region.CODE = "L" Then
                ' Must run before cl10 is appended, because it looks for the light_10 class GUID;
                ' a later call would rename the class just added. It searches every region with
                ' this CODE and stops after the first conversion.
                Dim lightchanged As Boolean = ChangeLightObjectMdl1V405(region.CODE)

                Dim li4 As New AUTOGENREGIONCLASSLIBRARYOBJECT()
                li4.NAME = "autogen_light_4"
                li4.GUID = "38382a7241bdf077553bce887052e208"
                ' Built by hand rather than with createClass: the class name is "NL2000 " plus the
                ' library name instead of "CL ", and LIBRARYOBJECT again has two slots with only
                ' slot 0 filled.
                Dim cl4 As New AUTOGENREGIONCLASS With {.NAME = "NL2000 autogen_light_4", .GUID = "63dab3d5218c41758264d7201f272023", .WIDTH = "2", .DEPTH = "2", _
                                                       .LIBRARYOBJECT = New AUTOGENREGIONCLASSLIBRARYOBJECT(1) {}}
                cl4.LIBRARYOBJECT(0) = li4
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = cl4

                Dim li6 As New AUTOGENREGIONCLASSLIBRARYOBJECT()
                li6.NAME = "autogen_light_6"
                li6.GUID = "e4cbee9348b7aea7b428b29c446a6733"
                Dim cl6 As New AUTOGENREGIONCLASS With {.NAME = "NL2000 autogen_light_6", .GUID = "e7da2cb702db44c59d6acc728eda7a33", .WIDTH = "2", .DEPTH = "2", _
                                                       .LIBRARYOBJECT = New AUTOGENREGIONCLASSLIBRARYOBJECT(1) {}}
                cl6.LIBRARYOBJECT(0) = li6
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = cl6

                Dim li8 As New AUTOGENREGIONCLASSLIBRARYOBJECT()
                li8.NAME = "autogen_light_8"
                li8.GUID = "d5745b344c6eea232168158e6541a5de"
                Dim cl8 As New AUTOGENREGIONCLASS With {.NAME = "NL2000 autogen_light_8", .GUID = "10d7a5f054124ce2ac503fedab09e61c", .WIDTH = "2", .DEPTH = "2", _
                                                      .LIBRARYOBJECT = New AUTOGENREGIONCLASSLIBRARYOBJECT(1) {}}
                cl8.LIBRARYOBJECT(0) = li8
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = cl8

                Dim li10 As New AUTOGENREGIONCLASSLIBRARYOBJECT()
                li10.NAME = "autogen_light_10"
                li10.GUID = "5af44be74744265398635ca734422683"
                Dim cl10 As New AUTOGENREGIONCLASS With {.NAME = "NL2000 autogen_light_10", .GUID = "118c55014e5811de7e5a2ba153747e3f", .WIDTH = "2", .DEPTH = "2", _
                                                        .LIBRARYOBJECT = New AUTOGENREGIONCLASSLIBRARYOBJECT(1) {}}
                cl10.LIBRARYOBJECT(0) = li10
                ReDim Preserve region.CLASS(region.CLASS.Length)
                region.CLASS(region.CLASS.Length - 1) = cl10
                ' Skipped when a light_10 class was converted, since that class now carries this
                ' light_20 GUID and name; adding cl20 as well would give the region two classes
                ' with the same GUID.
                If lightchanged = False Then
                    Dim li20 As New AUTOGENREGIONCLASSLIBRARYOBJECT()
                    li20.NAME = "autogen_light_20"
                    li20.GUID = "571872104dd159c3893dd391f2ac36a5"
                    Dim cl20 As New AUTOGENREGIONCLASS With {.NAME = "NL2000 autogen_light_20", .GUID = "9a992cffe0ea46bfbba8770a2e64bea0", .WIDTH = "2", .DEPTH = "2", _
                                                             .LIBRARYOBJECT = New AUTOGENREGIONCLASSLIBRARYOBJECT(1) {}}
                    cl20.LIBRARYOBJECT(0) = li20
                    ReDim Preserve region.CLASS(region.CLASS.Length)
                    region.CLASS(region.CLASS.Length - 1) = cl20


                End If


            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds the first class with the light_10 class GUID in any region whose CODE equals code,
    ''' gives it the light_20 class GUID and name, and returns True. It returns False when there is
    ''' no such class. Only GUID and NAME change, so the class keeps its original LIBRARYOBJECT
    ''' entries, WIDTH and DEPTH.
    ''' </summary>
    Public Function ChangeLightObjectMdl1V405(code As String) As Boolean

        For Each region As AUTOGENREGION In myAutogenDefaultXml.Items
            If region.CODE = code Then
                For Each buildingclass As AUTOGENREGIONCLASS In region.CLASS
                    If buildingclass.GUID = "118c55014e5811de7e5a2ba153747e3f" Then
                        ' Changing properties of the element inside For Each is allowed, because
                        ' the CLASS array being enumerated is not itself replaced.
                        buildingclass.GUID = "9a992cffe0ea46bfbba8770a2e64bea0"
                        buildingclass.NAME = "NL2000 autogen_light_20"
                        Return True
                    End If
                Next
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Writes the whole in-memory document as XML and replaces any existing file, because
    ''' FileMode.Create truncates it. UnicodeEncoding is UTF-16 little-endian with a byte order
    ''' mark, so the output is UTF-16 whatever encoding the loaded file used.
    ''' </summary>
    Public Sub SaveXml(FileName As String)
        Dim x As New System.Xml.Serialization.XmlSerializer(myAutogenDefaultXml.GetType())
        Dim tmpFile As New IO.FileStream(FileName, IO.FileMode.Create, IO.FileAccess.Write)
        Dim streamWriter As New IO.StreamWriter(tmpFile, New System.Text.UnicodeEncoding())
        x.Serialize(streamWriter, myAutogenDefaultXml)
        ' Closing the StreamWriter flushes its buffer and also closes tmpFile; without it, the end
        ' of the XML could stay unwritten.
        streamWriter.Close()
    End Sub

    ''' <summary>
    ''' Replaces the document with the one read from FileName; FileMode.Open requires that the file
    ''' already exists.
    ''' </summary>
    Public Sub LoadXml(ByVal FileName As String)
        Dim tmpFile As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        ' StreamReader detects a byte order mark, so a UTF-16 file from SaveXml reads back
        ' correctly; without a mark it assumes UTF-8.
        Dim tmpStreamReader As New IO.StreamReader(tmpFile)
        Dim deserializer As New System.Xml.Serialization.XmlSerializer(myAutogenDefaultXml.GetType())
        Try
            ' The field is assigned only after Deserialize returns, so when the XML cannot be
            ' read, the exception (an InvalidOperationException from XmlSerializer) leaves the
            ' previous document in place.
            myAutogenDefaultXml = DirectCast(deserializer.Deserialize(tmpStreamReader), AUTOGEN)
        Finally
            ' Runs even when deserialization throws, closing the reader and with it the file
            ' stream.
            tmpStreamReader.Close()
        End Try
    End Sub

End Class

    ''' <summary>
    ''' Root element AUTOGEN in no namespace. XmlSerializer maps each REGION child to one entry of
    ''' Items, in document order, with no wrapper element around them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)> _
    Public Class AUTOGEN

        Private itemsField() As AUTOGENREGION

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("REGION", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property Items() As AUTOGENREGION()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value() As AUTOGENREGION)
                Me.itemsField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class AUTOGENREGION

        ''' <summary>
        ''' Text of the REGION's CODE element; the handler only edits regions where this is "A" or
        ''' "L".
        ''' </summary>
        Private cODEField As String

        ''' <summary>
        ''' All CLASS children of a REGION, stored directly under it; the brackets in [CLASS] escape
        ''' the Visual Basic keyword. Each ReDim Preserve in the handler builds a new array and
        ''' stores it back through this property.
        ''' </summary>
        Private cLASSField() As AUTOGENREGIONCLASS

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property CODE() As String
            Get
                Return Me.cODEField
            End Get
            Set(ByVal value As String)
                Me.cODEField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("CLASS", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property [CLASS]() As AUTOGENREGIONCLASS()
            Get
                Return Me.cLASSField
            End Get
            Set(ByVal value() As AUTOGENREGIONCLASS)
                Me.cLASSField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class AUTOGENREGIONCLASS

        Private nAMEField As String

        Private gUIDField As String

        ''' <summary>
        ''' WIDTH and DEPTH are kept as text, and every class the handler creates gets "2" for both.
        ''' </summary>
        Private wIDTHField As String

        Private dEPTHField As String

        ''' <summary>
        ''' One LIBRARYOBJECT element per array entry, listed directly inside CLASS.
        ''' </summary>
        Private lIBRARYOBJECTField() As AUTOGENREGIONCLASSLIBRARYOBJECT

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property NAME() As String
            Get
                Return Me.nAMEField
            End Get
            Set(ByVal value As String)
                Me.nAMEField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property GUID() As String
            Get
                Return Me.gUIDField
            End Get
            Set(ByVal value As String)
                Me.gUIDField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property WIDTH() As String
            Get
                Return Me.wIDTHField
            End Get
            Set(ByVal value As String)
                Me.wIDTHField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property DEPTH() As String
            Get
                Return Me.dEPTHField
            End Get
            Set(ByVal value As String)
                Me.dEPTHField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("LIBRARYOBJECT", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property LIBRARYOBJECT() As AUTOGENREGIONCLASSLIBRARYOBJECT()
            Get
                Return Me.lIBRARYOBJECTField
            End Get
            Set(ByVal value() As AUTOGENREGIONCLASSLIBRARYOBJECT)
                Me.lIBRARYOBJECTField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class AUTOGENREGIONCLASSLIBRARYOBJECT

        ''' <summary>
        ''' Name and model GUID of the object a CLASS refers to; createClass stores the trimmed name
        ''' here.
        ''' </summary>
        Private nAMEField As String

        Private gUIDField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property NAME() As String
            Get
                Return Me.nAMEField
            End Get
            Set(ByVal value As String)
                Me.nAMEField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property GUID() As String
            Get
                Return Me.gUIDField
            End Get
            Set(ByVal value As String)
                Me.gUIDField = value
            End Set
        End Property
    End Class
