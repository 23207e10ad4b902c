Imports System.Xml

''' <summary>
''' All members are Shared and keep no state; they take an XmlElement or XmlDocument from the caller
''' and change it in place, and a missing node or attribute reads as "", 0, False or an empty
''' structure rather than raising an error.
''' </summary>
Public Class XMLFunctions
    ' ===================================================================================================
    '     XML functions. These routines provide a number of basic utility functions for working with 
    '     XML fragments. They allow you to get and set strings and attributes within XML. All our
    '     functions here are general, however, and do not apply to any specific structures or data
    '     within existing XML.
    ' ===================================================================================================

    Public Enum UpdFlag As Byte
        ''' <summary>
        ''' The members have the values 0, 1 and 2 in this order; UpdateXMLData takes the flag as an
        ''' Integer, so the order must not change.
        ''' </summary>
        MUST_EXIST          ' update existing element only; if it doesn't exist return False
        INSERT_NOT_FOUND    ' insert new element if it doesn't exist
        INSERT_ALWAYS       ' always insert a new element 
    End Enum

    ''' <summary>
    ''' SLASH separates path steps in CreateNewNode, and COMMA separates the point and rectangle
    ''' numbers in GetPointAttrib and GetRectAttrib.
    ''' </summary>
    Private Const SLASH As Char = "/"c
    Private Const COMMA As Char = ","c

    ' ===================================================================================================
    '  GetNodeText - Given an XML Element type variable and an XPath expression, returns a string
    '     containing the inner text of the element at the specified path. A relative path starts at
    '     the BaseNode, an absolute path (starting with a SLASH) starts at the document root.
    ' ===================================================================================================
    Public Shared Function GetNodeText(ByVal BaseNode As XmlElement, ByVal path As String) As String
        Dim Node As XmlElement
        GetNodeText = ""
        If BaseNode Is Nothing Then Exit Function

        ' SelectSingleNode evaluates path as XPath: a relative path starts from BaseNode, and the
        ' first matching node wins when several match.
        Node = BaseNode.SelectSingleNode(path)
        If Not (Node Is Nothing) Then GetNodeText = Node.InnerText
    End Function 'GetNodeText

    ''' <summary>
    ''' SetNodeText only changes an element that already exists; a null base or a path with no match
    ''' leaves the document unchanged, unlike UpdateXMLData, which can create elements.
    ''' </summary>
    Public Shared Sub SetNodeText(ByVal BaseNode As XmlElement, ByVal path As String, ByVal newval As String)
        Dim Node As XmlElement

        If BaseNode Is Nothing Then Exit Sub

        Node = BaseNode.SelectSingleNode(path)
        If Node Is Nothing Then Exit Sub

        ' Setting InnerText replaces all children of the element, including child elements, with a
        ' single text node.
        Node.InnerText = newval
    End Sub   'SetNodeText

    ' ===================================================================================================
    ' GetAttrib - Given an XMLElement obj, returns an attribute value found in the starting tag of the XML
    ' ===================================================================================================
    Public Shared Function GetAttrib(ByVal Node As XmlElement, ByVal attr As String) As String
        If Node Is Nothing Then Return ("")
        ' use IsDBNull() instead of IsNothing() - since DBNull can exist but does it's not 'nothing'
        If IsDBNull(Node.GetAttribute(attr)) Then Return ("")
        ' GetAttribute returns an empty string for an attribute that is not present, so absent and
        ' empty attributes look the same to every caller.
        Return (Node.GetAttribute(attr))
    End Function    'GetAttrib


    ' ===================================================================================================
    ' SetAttrib - Given an XMLElement obj, update passed attribute within start tag of the XML
    '
    '     - If value is empty then remove the attribute.
    ' ===================================================================================================
    Public Shared Sub SetAttrib(ByVal Node As XmlElement, ByVal attr As String, ByVal Value As String)
        If Node Is Nothing Then Exit Sub
        ' An empty Value removes the attribute, so writing "" and reading back through GetAttrib
        ' both give "".
        If Value.Length Then
            Node.SetAttribute(attr, Value)
        Else
            Node.RemoveAttribute(attr)
        End If
    End Sub

    ' ===================================================================================================
    '  GetNumAttrib - Given an XMLElement obj, returns an 'integer' attribute value found in the start 
    '      tag of the XML. Use attr name syntax, without preceeding @, LastSent, not @LastSent
    ' ===================================================================================================
    Public Shared Function GetNumAttrib(ByVal Node As XmlElement, ByVal attr As String) As Short
        Dim str As String
        str = GetAttrib(Node, attr)
        If str.Length = 0 Then Return (0)      'Failed to find Attrib or invalid attr value
        Try
            ' CShort also fails for numbers outside -32768 to 32767, so "40000" gives 0, the same
            ' result as a missing attribute.
            GetNumAttrib = CShort(str)
        Catch ex As Exception
            Return (0)        'Was not a valid # in attr value
        End Try
    End Function    'GetNumAttrib

    ' ===================================================================================================
    '  GetBoolAttrib - Given an XMLElement obj, returns a 'boolean' attribute value found in the attr. tag
    ' ===================================================================================================
    Public Shared Function GetBoolAttrib(ByVal Node As XmlElement, ByVal attr As String) As Boolean
        ' the attribute value is converted with CBool, e.g. True, False or a number
        Dim str As String
        str = GetAttrib(Node, attr)
        If str.Length = 0 Then Return (False)      'Failed to find Attrib or invalid attr value
        Try
            ' CBool accepts "True", "False" and numbers, where "0" is False and any other number
            ' is True; text such as "yes" fails and gives False.
            GetBoolAttrib = CBool(str)
        Catch ex As Exception
            Return (False)
        End Try
    End Function    'GetBoolAttrib


    ' ===================================================================================================
    '  GetNodeValue - return the inner text of a node at the given path
    '  Unlike GetNodeText, GetNodeValue allows you to specify an attribute in the xpath. eg.
    '          GetNodeValue(TenantInfoNode, "TenantRef/@TNTName") 
    ' ===================================================================================================
    Public Shared Function GetNodeValue(ByVal BaseNode As XmlElement, ByVal path As String) As String
        Dim attr As String, Node As XmlElement
        Dim pos As Integer

        ' The path is split only at the first "/@" after position 1: "TenantRef/@TNTName" gives
        ' the element path "TenantRef" and the attribute "TNTName".
        pos = InStr(path, "/@")
        If pos > 1 Then
            attr = Mid(path, pos + 2)
            path = Left(path, pos - 1)
        Else
            attr = ""
        End If

        If BaseNode Is Nothing Then Return ("")
        Node = BaseNode.SelectSingleNode(path)
        If Node Is Nothing Then Return ("")
        ' With an attribute part, the element must exist and the attribute value is returned, or
        ' "" when the attribute is absent.
        If Len(attr) Then Return (GetAttrib(Node, attr))
        Return (Node.InnerText)
    End Function    'GetNodeValue


    ' ===================================================================================================
    '   GetPointAttrib - Given an XMLElement obj, returns a System.Drawing.Point found in the specified
    '      attribute with the start tag of the XML. If no value found at attrib tag, return origin. Use 
    '      attr name syntax, without preceeding @, LastSent, not @LastSent
    ' ===================================================================================================
    Public Shared Function GetPointAttrib(ByVal Node As XmlElement, ByVal attr As String) As System.Drawing.Point
        Dim str As String, pos As Short

        str = GetAttrib(Node, attr)
        pos = str.IndexOf(COMMA)
        ' Nothing for a Point structure is its default of (0,0), so a missing or malformed value
        ' reads as the origin.
        If pos < 0 Then Return (Nothing)     'Failed to find Attrib or invalid attr value
        Try
            ' The text before the first comma is X and the rest is Y, so "10,20" gives (10,20),
            ' while "1,2,3" fails conversion and gives (0,0).
            Return (New System.Drawing.Point(CShort(str.Substring(0, pos)), CShort(str.Substring(pos + 1))))
        Catch ex As Exception
            Return (Nothing)        'Was not a valid # in attr value
        End Try

    End Function    'GetPointAttrib


    ' ===================================================================================================
    '   GetRectAttrib - Given an XMLElement obj, returns a System.Drawing.Rectangle found in the specified
    '      attribute with the start tag of the XML. If no value found at attrib tag, return origin. Use 
    '      attr name syntax, without preceeding @, LastSent, not @LastSent
    ' ===================================================================================================
    Public Shared Function GetRectAttrib(ByVal Node As XmlElement, ByVal attr As String) As System.Drawing.Rectangle
        Dim attrval As String
        attrval = GetAttrib(Node, attr)

        Dim lparts() As String = attrval.Split(New Char() {COMMA})
        ' There must be exactly four comma-separated parts, read as X, Y, Width and Height, so
        ' "10, 20, 300, 200" works; a missing attribute splits into a single part and gives an
        ' empty Rectangle.
        If lparts.GetUpperBound(0) <> 3 Then Return (Nothing)     'Corrupt data

        Try
            Return (New System.Drawing.Rectangle(CShort(lparts(0).Trim), CShort(lparts(1).Trim), _
                      CShort(lparts(2).Trim), CShort(lparts(3).Trim)))
        Catch ex As Exception
            Return (Nothing)        'invalid values in data
        End Try

    End Function    'GetRectAttrib


    ' ===================================================================================================
    '   UpdateXMLData - Given the path to an Xml element in an XMLDocument (optionally followed by
    '      /@name to address an attribute of that element), update the text of the element or the
    '      value of the attribute. The flag (see UpdFlag Enum above) controls insertion:
    '          MUST_EXIST       - update an existing element only; return False if it doesn't exist
    '          INSERT_NOT_FOUND - insert a new element if it doesn't exist
    '          INSERT_ALWAYS    - always insert a new element
    '
    ' Assumes the level 1 node exists (root node) for insertion of a new Node.
    ' Returns True if the data was written.
    ' ===================================================================================================
    Public Shared Function UpdateXMLData(ByRef XMLDoc As System.Xml.XmlDocument, _
            ByVal path As String, ByVal Value As String, Optional ByVal flag As Integer = UpdFlag.INSERT_NOT_FOUND) As Boolean
        Dim attr As String, newNode As XmlElement, node As XmlElement
        Dim pos As Integer

        Dim completed As Boolean = False

        ' An optional "/@name" ending is split off, as in GetNodeValue, so the rest of the path
        ' always names an element under the document root.
        pos = InStr(path, "/@")
        If pos > 1 Then
            attr = Mid(path, pos + 2)
            path = Left(path, pos - 1)
        Else
            attr = ""
        End If

        ' The path is evaluated from DocumentElement, so it must not name the root element itself.
        node = XMLDoc.DocumentElement.SelectSingleNode(path)
        If node Is Nothing Then
            ' With MUST_EXIST (0), a missing element ends here and the function returns False with
            ' nothing changed.
            If flag = UpdFlag.MUST_EXIST Then GoTo endupd
        Else
            ' With MUST_EXIST or INSERT_NOT_FOUND, an existing element is updated in place;
            ' INSERT_ALWAYS (2) falls through and creates another element even when one is already
            ' there.
            If flag <> UpdFlag.INSERT_ALWAYS Then
                If Len(attr) Then
                    node.SetAttribute(attr, Value)
                Else
                    node.InnerText = Value
                End If
                completed = True
                GoTo endupd
            End If
        End If

        ' This point is reached for a missing element with flag 1 or 2, or for an existing one
        ' with flag 2. Tracing "Settings/Window/@Left" with value "10" and no Window element: the
        ' function creates Window under Settings and sets Left="10".
        newNode = CreateNewNode(XMLDoc, path)

        If Len(attr) Then
            newNode.SetAttribute(attr, Value)
        Else
            newNode.InnerText = Value
        End If
        completed = True

endupd:
        UpdateXMLData = completed
    End Function    'UpdateXMLData


    ' ===================================================================================================
    ' CreateNewNode - A private function that creates the named node at the given path below the 
    '      document root. If any of the parent nodes on the path do not exist in the XML, they are 
    '      first created. Returns the new node.
    ' ===================================================================================================
    Private Shared Function CreateNewNode(ByRef XMLDoc As XmlDocument, ByVal path As String) As XmlElement
        Dim pos As Integer
        Dim nodename As String, Node As XmlElement

        ' A path with no slash is a direct child of the root element and is always appended there
        ' as a new element.
        If InStr(path, SLASH) = 0 Then
            CreateNewNode = XMLDoc.CreateElement(path)
            XMLDoc.DocumentElement.AppendChild(CreateNewNode)
            Exit Function
        End If

        'Last element of path
        pos = Len(path)
        ' The backward scan stops at the last slash, which splits the path into the parent path
        ' and the new element name.
        Do Until pos = 0
            If Mid(path, pos, 1) = SLASH Then Exit Do
            pos = pos - 1
        Loop

        nodename = Mid(path, pos + 1)
        ' Every step of the path is later passed to CreateElement, so each step must be a plain
        ' element name with no predicate or axis.
        path = Left(path, pos - 1)  'path of the parent node
        Node = XMLDoc.DocumentElement.SelectSingleNode(path)
        ' A missing parent is created by the same routine, so "A/B/C" with only A present first
        ' appends B to A, then appends C to B; an existing parent is the first one matching the
        ' path.
        If Node Is Nothing Then Node = CreateNewNode(XMLDoc, path)

        CreateNewNode = XMLDoc.CreateElement(nodename)
        Node.AppendChild(CreateNewNode)
    End Function    'CreateNewNode


    ' ===================================================================================================
    '   GetPathToNode - Finds the path to a node given it's first occurrence in the XMLDocument. Fully 
    '       qualified path is returned 'firstFoundLevel/secondFoundLevel ...like this/ID102' 
    '       Pass base node as XMLDoc.DocumentElement. 
    ' ===================================================================================================
    Public Shared Function GetPathToNode(ByVal NodeName As String, ByVal BaseNode As XmlElement) As String
        Dim Node As XmlElement
        Dim path As String = ""

        ' A null BaseNode leaves without setting a result, so Nothing is returned rather than "".
        If BaseNode Is Nothing Then Exit Function

        ' The search is depth-first in document order over child elements only, and each child is
        ' fully searched before its next sibling is checked.
        For Each Node In BaseNode.SelectNodes("*")
            If Node.LocalName = NodeName Then
                'Found it - set value 
                path = NodeName
            Else
                ' if Node has children then recurse into those
                path = GetPathToNode(NodeName, Node)
                ' Each level adds its own name on the way back out, so for <R><A><B/></A></R> the
                ' call with "B" and R gives "A/B", without R and with no leading slash.
                If Len(path) Then path = Node.LocalName & "/" & path
            End If
            'stop at the first match
            If Len(path) Then Exit For
        Next
        Return (path)
    End Function    'getPathToNode


    ' ===================================================================================================
    '   GetPathOfNode - given any XmlElement in a Document, work out the Path of this node from the root 
    '   Does not preceed the path with a slash, so must be added by caller if required.
    ' ===================================================================================================
    Public Shared Function GetPathOfNode(ByVal Node As XmlElement, ByVal RootNode As XmlElement) As String
        Dim ParentNode As XmlElement, NodeChild As XmlElement
        Dim result As String = ""
        Dim LevelNo As Integer
        If Node Is Nothing Then Return result    'no node, return an empty path
        ' if passed the root node itself, return an empty path
        If Node Is RootNode Then GoTo endgetpath

        ' partialPath collects the path from the node upward, with each new step placed at the
        ' front.
        Dim partialPath As String = ""
        While Not (Node.ParentNode Is Nothing)     'Go back up the tree to the base
            ParentNode = Node.ParentNode
            ' ChildNodes counts nodes of every kind, text included, so an element with sibling
            ' text still gets an index such as [1], which selects the same element.
            If ParentNode.ChildNodes.Count = 1 Then
                partialPath = Node.LocalName & "/" & partialPath    'If we are an only child, dont need a #
            Else
                LevelNo = 1
                For Each NodeChild In ParentNode.SelectNodes("*")
                    If NodeChild.LocalName = Node.LocalName Then
                        If NodeChild Is Node Then Exit For    ' found node, exit with current count
                        LevelNo = LevelNo + 1
                    End If
                Next
                ' The index is the 1-based position among siblings with the same name, in XPath
                ' form. For <Root><Item/><Item><Name/></Item></Root>, a call for Name gives
                ' "Item[2]/Name".
                partialPath = Node.LocalName & "[" & LevelNo & "]/" & partialPath
            End If
            Node = ParentNode

            ' The walk ends at the first ancestor whose local name equals RootNode's local name;
            ' that ancestor is compared by name, not by identity, and is left out of the path.
            If Node.LocalName = RootNode.LocalName Then Exit While
        End While

        ' The slash left after the last step is trimmed off, giving a path relative to the root
        ' with no leading slash.
        result = Left(partialPath, Len(partialPath) - 1)    'trim the last "/" off the end of the path
endgetpath:
        Return (result)
    End Function    'GetPathOfNode

    ' ===================================================================================================
    '   ConvertToColor() - Given a string return a System.Drawing.Color object
    '                      Options allowed; R G B, colour name. E.G.
    '                          34 65 156, Orange
    ' ===================================================================================================
    Public Shared Function ConvertToColor(ByVal colorstr As String) As System.Drawing.Color
        If colorstr.Length = 0 Then Return System.Drawing.Color.Empty
        ' The text is split on single spaces, so exactly three parts are read as R, G and B, and
        ' anything else is taken as a colour name.
        Dim rgb() As String = Split(colorstr, " ")
        If UBound(rgb) = 2 Then
            ' FromArgb gives full opacity, so "34 65 156" comes back with A=255; a non-numeric
            ' part makes CInt fail and a number outside 0 to 255 makes FromArgb raise an error,
            ' with nothing caught here.
            Return (System.Drawing.Color.FromArgb(CInt(rgb(0)), CInt(rgb(1)), CInt(rgb(2))))
        Else
            ' An unknown name gives a colour whose ARGB value is 0, so ColorToString later writes
            ' "" for it.
            Return (System.Drawing.Color.FromName(colorstr)) 'assume name of color
        End If
    End Function    'ConvertToColor()  Get System.Drawing.Color from XML String


    ' ===================================================================================================
    '   ColorToString() - convert a System.Drawing.Color object to a string. If a Named Color, write
    '                     only the name, otherwise give RGB values. Examples;
    '                          CornflowerBlue
    '                          21 34 76 (RGB)...
    ' ===================================================================================================
    Public Shared Function ColorToString(ByVal col As System.Drawing.Color) As String
        ' Color.Empty and fully transparent colours both have A=0 and are written as "", which
        ' ConvertToColor reads back as Color.Empty.
        If col.A > 0 Then           ' need to have an alpha value to tell if system.drawing.color object set
            If col.IsNamedColor Then Return (col.Name)
            ' Colours made with FromArgb are not named, so they are written as "R G B" in the form
            ' ConvertToColor reads; any partial alpha is dropped.
            Return (CStr(col.R) & " " & CStr(col.G) & " " & CStr(col.B))
        Else
            Return ("")
        End If
    End Function    'ColorToString()  

End Class   'XMLFunctions
