' Stand-in for the host's interop assembly (Interop.EA, namespace EA), which can't be had here.
' It holds only the members that the add-in and the host example call. The model is an XML file:
' an object's changes reach the model only through its Update(), and each Get... call and each
' collection read shows what the model holds now.

Public Enum ObjectType
    otElement = 4
End Enum

''' <summary>A model object read from one XML node; Update() writes it back.</summary>
Public MustInherit Class ModelItem
    Friend ReadOnly Node As XElement
    Private ReadOnly _owner As XElement

    Friend Sub New(node As XElement, owner As XElement)
        Me.Node = node
        _owner = owner
    End Sub

    Protected Function Attr(name As String) As String
        Return CStr(Node.Attribute(name))
    End Function

    ' Writes the name/value pairs and puts a new node into the model.
    Protected Sub Save(ParamArray pairs As Object())
        For i As Integer = 0 To pairs.Length - 1 Step 2
            Node.SetAttributeValue(CStr(pairs(i)), pairs(i + 1))
        Next
        If Node.Parent Is Nothing Then _owner.Add(Node)
    End Sub
End Class

Public Class Collection
    Implements IEnumerable

    Private _items As New List(Of Object)
    Private ReadOnly _read As Func(Of IEnumerable(Of Object))
    Private ReadOnly _addNew As Func(Of String, String, Object)
    Private ReadOnly _delete As Action(Of Object)

    Friend Sub New(read As Func(Of IEnumerable(Of Object)), addNew As Func(Of String, String, Object), delete As Action(Of Object))
        _read = read
        _addNew = addNew
        _delete = delete
        Refresh()
    End Sub

    Public ReadOnly Property Count As Short
        Get
            Return CShort(_items.Count)
        End Get
    End Property

    Public Function GetAt(index As Short) As Object
        Return _items(index)
    End Function

    ' Nothing when there is no item of that name.
    Public Function GetByName(name As String) As Object
        Return _items.FirstOrDefault(Function(item) item.Name = name)
    End Function

    ' The new item reaches the model through its Update(); this collection shows it after Refresh.
    Public Function AddNew(name As String, type As String) As Object
        Return _addNew(name, type)
    End Function

    ' Takes the item out of the model, not out of this collection.
    Public Sub DeleteAt(index As Short, refresh As Boolean)
        _delete(_items(index))
    End Sub

    Public Sub Refresh()
        _items = _read().ToList()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _items.GetEnumerator()
    End Function
End Class

Public Class TaggedValue
    Inherits ModelItem
    Public Name As String
    Public Value As String

    Friend Sub New(node As XElement, owner As XElement)
        MyBase.New(node, owner)
        Name = Attr("name")
        Value = Attr("value")
    End Sub

    Public Function Update() As Boolean
        Save("name", Name, "value", Value)
        Return True
    End Function

    Friend Shared Function Read(owner As XElement, make As Func(Of XElement, Object)) As Collection
        Return New Collection(Function() owner.Elements("tag").Select(make),
                              Function(name, type) make(New XElement("tag", New XAttribute("name", name))), Nothing)
    End Function
End Class

Public Class ConnectorTag
    Inherits TaggedValue

    Friend Sub New(node As XElement, owner As XElement)
        MyBase.New(node, owner)
    End Sub
End Class

Public Class Element
    Inherits ModelItem
    Public ReadOnly ElementID As Integer
    Public ReadOnly ElementGUID As String
    Public Type As String
    Public Stereotype As String
    Public StereotypeEx As String
    Public Name As String
    Public [Alias] As String

    Friend Sub New(node As XElement)
        MyBase.New(node, Nothing)
        ElementID = CInt(Attr("id"))
        ElementGUID = Attr("guid")
        Type = Attr("type")
        Stereotype = Attr("stereotype")
        StereotypeEx = Stereotype
        Name = Attr("name")
        [Alias] = Attr("alias")
    End Sub

    Public Function Update() As Boolean
        Save("type", Type, "stereotype", Stereotype, "name", Name, "alias", [Alias])
        Return True
    End Function

    Public ReadOnly Property TaggedValues As Collection
        Get
            Return TaggedValue.Read(Node, Function(n) New TaggedValue(n, Node))
        End Get
    End Property

    ' The connectors that have this element at either end.
    Public ReadOnly Property Connectors As Collection
        Get
            Dim model As XElement = Node.Parent
            Return New Collection(Function() model.Elements("connector").
                                      Where(Function(c) c.@client = CStr(ElementID) Or c.@supplier = CStr(ElementID)).
                                      Select(Function(c) New Connector(c)),
                                  Nothing, Nothing)
        End Get
    End Property
End Class

''' <summary>Client is the child, supplier the parent.</summary>
Public Class Connector
    Inherits ModelItem
    Public ReadOnly ConnectorID As Integer
    Public ReadOnly Stereotype As String
    Public ReadOnly ClientID As Integer
    Public ReadOnly SupplierID As Integer

    Friend Sub New(node As XElement)
        MyBase.New(node, Nothing)
        ConnectorID = CInt(Attr("id"))
        Stereotype = Attr("stereotype")
        ClientID = CInt(Attr("client"))
        SupplierID = CInt(Attr("supplier"))
    End Sub

    Public ReadOnly Property TaggedValues As Collection
        Get
            Return TaggedValue.Read(Node, Function(n) New ConnectorTag(n, Node))
        End Get
    End Property
End Class

''' <summary>An element's place on a diagram; y grows upwards, so top > bottom.</summary>
Public Class DiagramObject
    Inherits ModelItem
    Public ReadOnly ElementID As Integer
    Public left As Integer
    Public right As Integer
    Public top As Integer
    Public bottom As Integer

    Friend Sub New(node As XElement)
        MyBase.New(node, Nothing)
        ElementID = CInt(Attr("element"))
        left = CInt(Attr("left"))
        right = CInt(Attr("right"))
        top = CInt(Attr("top"))
        bottom = CInt(Attr("bottom"))
    End Sub

    Public Function Update() As Boolean
        Save("left", left, "right", right, "top", top, "bottom", bottom)
        Return True
    End Function
End Class

Public Class DiagramLink
    Inherits ModelItem
    Public ReadOnly ConnectorID As Integer
    Public Path As String

    Friend Sub New(node As XElement)
        MyBase.New(node, Nothing)
        ConnectorID = CInt(Attr("connector"))
        Path = Attr("path")
    End Sub

    Public Function Update() As Boolean
        Save("path", Path)
        Return True
    End Function
End Class

Public Class Diagram
    Inherits ModelItem
    Public ReadOnly DiagramID As Integer
    Public ReadOnly StyleEx As String
    Private ReadOnly _selection As List(Of Integer)

    Friend Sub New(node As XElement, selection As List(Of Integer))
        MyBase.New(node, Nothing)
        DiagramID = CInt(Attr("id"))
        StyleEx = Attr("styleEx")
        _selection = selection
    End Sub

    Public ReadOnly Property DiagramObjects As Collection
        Get
            Return New Collection(Function() Node.Elements("object").Select(Function(o) New DiagramObject(o)), Nothing, Nothing)
        End Get
    End Property

    Public ReadOnly Property DiagramLinks As Collection
        Get
            Return New Collection(Function() Node.Elements("link").Select(Function(l) New DiagramLink(l)), Nothing, Nothing)
        End Get
    End Property

    ' AddNew(CStr(elementID), "") selects that element's object; DeleteAt deselects.
    Public ReadOnly Property SelectedObjects As Collection
        Get
            Return New Collection(Function() _selection.Select(Function(id) ObjectOf(id)),
                                  Function(name, type)
                                      _selection.Add(CInt(name))
                                      Return ObjectOf(CInt(name))
                                  End Function,
                                  Sub(item) _selection.Remove(item.ElementID))
        End Get
    End Property

    Private Function ObjectOf(elementID As Integer) As DiagramObject
        Return New DiagramObject(Node.Elements("object").First(Function(o) o.@element = CStr(elementID)))
    End Function
End Class

Public Class EventProperty
    Public ReadOnly Value As Object

    Friend Sub New(value As Object)
        Me.Value = value
    End Sub
End Class

Public Class EventProperties
    Private ReadOnly _values As Object()

    Public Sub New(ParamArray values As Object())
        _values = values
    End Sub

    Public Function [Get](index As Object) As EventProperty
        Return New EventProperty(_values(CInt(index)))
    End Function
End Class

Public Class Repository
    Private _model As XDocument
    Private _path As String = ""
    Private _current As Integer
    Private ReadOnly _selections As New Dictionary(Of Integer, List(Of Integer))
    Private ReadOnly _technologies As New List(Of XDocument)

    ' The host example's part: load the model, save it back, take the add-in's technology.
    Public Sub OpenFile(path As String)
        _model = XDocument.Load(path)
        _path = path
    End Sub

    Public Sub SaveFile()
        _model.Save(_path)
    End Sub

    Public Sub AddTechnology(document As String)
        If document <> "" Then _technologies.Add(XDocument.Parse(document))
    End Sub

    Public ReadOnly Property ConnectionString As String
        Get
            Return _path
        End Get
    End Property

    ''' <summary>
    ''' This stub reads LibraryVersion from the libraryVersion attribute of the model file. In the
    ''' modelling tool it is the build number of the running tool, so a test can set it per model.
    ''' </summary>
    Public ReadOnly Property LibraryVersion As Integer
        Get
            Return CInt(_model.Root.@libraryVersion)
        End Get
    End Property

    Public Function IsTechnologyEnabled(id As String) As Boolean
        Dim disabled As String() = Split(_model.Root.@disabledTechnologies & "", ",")
        Return _technologies.Any(Function(t) t.Descendants("Documentation").Any(Function(d) d.@id = id)) _
            And Not disabled.Contains(id)
    End Function

    Private Function Find(kind As String, key As String, value As Object) As XElement
        Return _model.Root.Elements(kind).First(Function(e) CStr(e.Attribute(key)) = CStr(value))
    End Function

    Public Function GetElementByID(id As Integer) As Element
        Return New Element(Find("element", "id", id))
    End Function

    Public Function GetElementByGuid(guid As String) As Element
        Return New Element(Find("element", "guid", guid))
    End Function

    Public Function GetConnectorByID(id As Integer) As Connector
        Return New Connector(Find("connector", "id", id))
    End Function

    Public Function GetDiagramByID(id As Integer) As Diagram
        If Not _selections.ContainsKey(id) Then _selections(id) = New List(Of Integer)
        Return New Diagram(Find("diagram", "id", id), _selections(id))
    End Function

    Public Function GetCurrentDiagram() As Diagram
        If _current = 0 Then Return Nothing
        Return GetDiagramByID(_current)
    End Function

    ''' <summary>
    ''' In this stub OpenDiagram only checks that the diagram exists (First throws if it doesn't),
    ''' makes it current and prints a line. The tool also opens the diagram in its user interface.
    ''' </summary>
    Public Sub OpenDiagram(id As Integer)
        Find("diagram", "id", id)
        _current = id
        Console.WriteLine("OpenDiagram: diagram " & id & " is open and current")
    End Sub

    Public Sub CloseDiagram(id As Integer)
        If _current = id Then _current = 0
        Console.WriteLine("CloseDiagram: diagram " & id & " is closed")
    End Sub

    ''' <summary>
    ''' In this stub SaveDiagram only prints a line. The tool saves the open diagram's pending
    ''' changes here; in this stub, changes reach the model only through each object's Update().
    ''' </summary>
    Public Sub SaveDiagram(id As Integer)
        Console.WriteLine("SaveDiagram: diagram " & id & " has nothing more to save")
    End Sub

    ''' <summary>
    ''' In this stub AdviseElementChange only prints a line. In the tool it makes the user interface
    ''' reload the changed element.
    ''' </summary>
    Public Sub AdviseElementChange(id As Integer)
        Console.WriteLine("AdviseElementChange: element " & id & " changed")
    End Sub

    ' Runs the SQL on SQLite over t_object and t_diagramobjects, filled from the model, and
    ' returns the rows as the host does, one element per column named by its alias.
    Public Function SQLQuery(sql As String) As String
        ' Only four columns of t_object and two of t_diagramobjects are created, and no other
        ' table. A query that names any other column or table of the tool's database fails here,
        ' though it would run in the tool.
        Using connection As New SqliteConnection("Data Source=:memory:")
            connection.Open()
            Execute(connection, "CREATE TABLE t_object (Object_ID INTEGER, Name TEXT, Stereotype TEXT, Object_Type TEXT);" &
                                "CREATE TABLE t_diagramobjects (Object_ID INTEGER, Diagram_ID INTEGER)")
            For Each e In _model.Root.Elements("element")
                Execute(connection, "INSERT INTO t_object VALUES (@p0, @p1, @p2, @p3)", CInt(e.@id), e.@name, e.@stereotype, e.@type)
            Next
            For Each o In _model.Root.Elements("diagram").Elements("object")
                Execute(connection, "INSERT INTO t_diagramobjects VALUES (@p0, @p1)", CInt(o.@element), CInt(o.Parent.@id))
            Next
            Dim data As New XElement("Data")
            Using command As New SqliteCommand(sql, connection), reader = command.ExecuteReader()
                While reader.Read()
                    data.Add(New XElement("Row", Enumerable.Range(0, reader.FieldCount).
                                          Select(Function(i) New XElement(reader.GetName(i), reader.GetValue(i)))))
                End While
            End Using
            Return New XElement("EADATA", New XElement("Dataset_0", data)).ToString(SaveOptions.DisableFormatting)
        End Using
    End Function

    Private Shared Sub Execute(connection As SqliteConnection, sql As String, ParamArray values As Object())
        Using command As New SqliteCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub
End Class
