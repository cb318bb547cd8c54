' Abstract base that holds the identity of one report reference: site, asset, event time, test,
' section, component, object type and display event type, plus metadata, a state DataSet and a
' min/max event-time range. Identity is carried by KeyString, which joins nine of these fields
' with "|" and can parse them back. GetHashCode hashes that string, and Key exposes the hash.
' keyObject copies every property into a new belmemex.util.methodInterfaceObjects.BelmemexRefType,
' or loads them from any object that exposes the same property names.
Imports belmemex.util


Namespace belmemex.report
	Public MustInherit Class BelmemexRefType

        ''' <summary>
        ''' Backing fields are Protected, so subclasses can set them directly and skip the property
        ''' setters.
        ''' </summary>
        Protected asset_UUID As String
        Protected site_id As String
        Protected obj_id As String
        Protected gmt_event As String
        Protected test_type_id As String
        Protected test_name As String
        Protected section_id As String
        Protected section_name As String
        Protected component_id As String
        Protected Const export_type As String = "none"
        Protected Object_Type As String
        Protected DisplayEvent_Type As String

        ''' <summary>
        ''' Split separator for the KeyString setter; it has to stay the same character as the
        ''' literal "|" the getter joins with, or a string will not parse back into the same parts.
        ''' </summary>
        Protected delim As Char() = {"|"c}
        Protected meta As String
        Protected stateds As DataSet
        ''' <summary>
        ''' This field and max_gmt_event are not part of KeyString, so they never affect the hash or
        ''' Key; they travel only through their properties and keyObject.
        ''' </summary>
        Protected min_gmt_event As String
        Protected max_gmt_event As String

        Public Property AssetUUID() As String
            Get
                Return asset_UUID
            End Get
            Set(ByVal value As String)
                asset_UUID = value
            End Set
        End Property

        Public Property SiteID() As String
            Get
                Return site_id
            End Get
            Set(ByVal value As String)
                site_id = value
            End Set
        End Property

        Public Property ObjectID() As String
            Get
                Return obj_id
            End Get
            Set(ByVal value As String)
                obj_id = value
            End Set
        End Property

        Public Property GMTEvent() As String
            Get
                Return gmt_event
            End Get
            Set(ByVal value As String)
                gmt_event = value
            End Set
        End Property

        Public Property TestTypeID() As String
            Get
                Return test_type_id
            End Get
            Set(ByVal value As String)
                test_type_id = value
            End Set
        End Property

        Public Property TestName() As String
            Get
                Return test_name
            End Get
            Set(ByVal value As String)
                test_name = value
            End Set
        End Property

        Public Property SectionID() As String
            Get
                Return section_id
            End Get
            Set(ByVal value As String)
                section_id = value
            End Set
        End Property

        Public Property SectionName() As String
            Get
                Return section_name
            End Get
            Set(ByVal value As String)
                section_name = value
            End Set
        End Property

        Public Property ComponentID() As String
            Get
                Return component_id
            End Get
            Set(ByVal value As String)
                component_id = value
            End Set
        End Property


        Public Property ObjectType() As String
            Get
                Return Object_Type
            End Get
            Set(ByVal value As String)
                Object_Type = value
            End Set
        End Property

        Public Property DisplayEventType() As String
            Get
                Return DisplayEvent_Type
            End Get
            Set(ByVal value As String)
                DisplayEvent_Type = value
            End Set
        End Property
        Public Property Metadata() As String
            Get
                Return meta
            End Get
            Set(ByVal value As String)
                meta = value
            End Set
        End Property

        ''' <summary>
        ''' Equals the hash of KeyString, so it changes whenever any of the nine key fields change.
        ''' Two different key strings can still produce the same number, so Key alone does not prove
        ''' two records have the same key.
        ''' </summary>
        Public ReadOnly Property Key() As Integer
            Get
                Return Me.GetHashCode
            End Get
        End Property

        Public Property minGMTEvent() As String
            Get
                Return min_gmt_event
            End Get
            Set(ByVal value As String)
                min_gmt_event = value
            End Set
        End Property

        Public Property maxGMTEvent() As String
            Get
                Return max_gmt_event
            End Get
            Set(ByVal value As String)
                max_gmt_event = value
            End Set
        End Property


        ''' <summary>
        ''' The getter builds a fresh util object on every read, so changing the returned object
        ''' does not change this instance.
        ''' </summary>
        Public Property keyObject() As Object
            Get
                Dim obj As New Global.belmemex.util.methodInterfaceObjects.BelmemexRefType
                obj.AssetUUID = Me.AssetUUID
                obj.SiteID = Me.SiteID
                obj.ObjectID = Me.ObjectID
                obj.GMTEvent = Me.GMTEvent
                obj.TestTypeID = Me.TestTypeID
                obj.TestName = Me.TestName
                obj.SectionID = Me.SectionID
                obj.SectionName = Me.SectionName
                obj.ComponentID = Me.ComponentID
                obj.ObjectType = Me.ObjectType
                obj.DisplayEventType = Me.DisplayEventType
                obj.Metadata = Me.Metadata
                obj.StateDataSet = Me.StateDataSet
                obj.minGMTEvent = Me.minGMTEvent
                obj.maxGMTEvent = Me.maxGMTEvent
                Return obj
            End Get
            Set(ByVal value As Object)
                ' value is late-bound (As Object), so any object with these property names is
                ' accepted; a missing member fails at run time, and all fifteen properties are
                ' overwritten.
                Me.AssetUUID = value.AssetUUID
                Me.SiteID = value.SiteID
                Me.ObjectID = value.ObjectID
                Me.GMTEvent = value.GMTEvent
                Me.TestTypeID = value.TestTypeID
                Me.TestName = value.TestName
                Me.SectionID = value.SectionID
                Me.SectionName = value.SectionName
                Me.ComponentID = value.ComponentID
                Me.ObjectType = value.ObjectType
                Me.DisplayEventType = value.DisplayEventType
                Me.Metadata = value.Metadata
                Me.StateDataSet = value.StateDataSet
                Me.minGMTEvent = value.minGMTEvent
                Me.maxGMTEvent = value.maxGMTEvent
            End Set
        End Property

        Public Property KeyString() As String
            Get
                ' Order: site, asset, event, test type, section, object type, object, component,
                ' display event type. For example, "S1", "A7", "T0", "3", "2", "X", "O9", "C4",
                ' "E" gives "S1|A7|T0|3|2|X|O9|C4|E" (nine parts). & turns a Nothing field into an
                ' empty part. TestName, SectionName, metadata and the time range are left out.
                Dim ks As String = SiteID & "|" & AssetUUID & "|" & GMTEvent & "|" & TestTypeID & "|" & SectionID & "|" & ObjectType & "|" & ObjectID & "|" & ComponentID & "|" & DisplayEventType
                Return ks
            End Get
            Set(ByVal value As String)
                ' A field value that itself contains "|" yields extra parts and shifts every later
                ' field, and a Nothing value fails in Split before any check runs.
                Dim s As String() = value.Split(delim)
                ' Accepts 9, 10 or 11 parts; 9 is the getter's own output. With 10 parts the tenth
                ' is ignored, and any other count throws without changing any field.
                If s.Length > 8 And s.Length < 12 Then
                    SiteID = s(0)
                    AssetUUID = s(1)
                    GMTEvent = s(2)
                    TestTypeID = s(3)
                    SectionID = s(4)
                    ObjectType = s(5)
                    ObjectID = s(6)
                    ComponentID = s(7)
                    DisplayEventType = s(8)

                    ' With 9 or 10 parts, TestName and SectionName keep whatever values they had
                    ' before.
                    If s.Length = 11 Then
                        TestName = s(9)
                        SectionName = s(10)
                    End If

                Else
                    Throw New Exception("Invalid key string: " & value)
                End If

            End Set

        End Property

        ''' <summary>
        ''' Holds whatever DataSet the caller assigns; keyObject passes it along in both directions.
        ''' </summary>
        Public Property StateDataSet() As DataSet
            Get
                Return stateds
            End Get
            Set(ByVal value As DataSet)
                stateds = value
            End Set
        End Property

        ''' <summary>
        ''' Because the hash follows the mutable key fields, changing any of them while the instance
        ''' is stored in a hash-based collection leaves it under its old hash, so lookups no longer
        ''' find it.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Dim ks As String = Me.KeyString
            Return ks.GetHashCode
        End Function

	End Class
End Namespace
