Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports CardSharpEngine
Imports ClassLibrary
Imports ClassLibrary.XMLFunctions
''' <summary>
''' Builds every card image in memory from one sprite sheet. CreateCards reads the XML layout and
''' fills bmCards with faces and bmBack with backs. Each image gets a black 1 px border and rounded
''' transparent corners from MakeCornersTransparent.
''' </summary>
Public Class MakeCardDeck
    ' this class will produce all the 52 images as well as back image using coords
    ' from the card images file
    Public bmCards(52) As Bitmap
    ''' <summary>
    ''' Back images go in slots 0 to 4 in XML order, and numBacks counts how many were made.
    ''' </summary>
    Public bmBack(4) As Bitmap
    Public numBacks As Short
    Private XMLLib As ClassLibrary.XMLFunctions
    ''' <summary>
    ''' Card size in pixels comes from the General element's size attribute. It stays zero until
    ''' CreateCards runs, and GetPosition and MakeCornersTransparent both depend on it.
    ''' </summary>
    Private cardWidth, cardHeight As Short

    ReadOnly Property Width() As Short
        Get
            Return cardWidth
        End Get
    End Property
    ReadOnly Property Height() As Short
        Get
            Return cardHeight
        End Get
    End Property

    ''' <summary>
    ''' Works in one pass: first the size, sheet, red colour and font, then pip rectangles and backs
    ''' from Images/Rect, then faces from Cards/Card for each suit. Any exception shows its message
    ''' in a box and stops the build, so the arrays hold only what was drawn before it.
    ''' </summary>
    Sub CreateCards(ByVal defnFile As String)
        Dim path As String = System.IO.Path.GetDirectoryName(defnFile.Replace("\", "/"))
        ' open xml defintion file
        Dim doc As New XmlDocument
        Try
            doc.Load(defnFile)
            Dim root = doc.DocumentElement
            Dim node As XmlElement

            node = root.SelectSingleNode("General")
            Dim pos As Point = GetPointAttrib(node, "size")
            cardWidth = pos.X : cardHeight = pos.Y

            ' The sprite sheet path is relative to the folder that holds the definition file, so
            ' the XML and its image must stay together.
            Dim bmStart As Bitmap = _
            Image.FromFile((path & "\" & GetAttrib(node, "src")).Replace("\", "/"))

            ' make pip images
            Dim pipImg(4) As Rectangle

            ' make numBacks backs from data in xml file
            Dim style As FontStyle = FontStyle.Regular
            Dim brush As New SolidBrush(Color.Black)

            ' faceoffset is where the face text is drawn on cards that have no sprite rectangle
            ' for their suit.
            pos = GetPointAttrib(node, "faceoffset")
            Dim facePos As New Point(pos.X, pos.Y)

            Dim redColor As Color = XMLFunctions.ConvertToColor( _
            node.GetAttribute("redcolor"))

            'get the font
            node = root.SelectSingleNode("Font")
            ' Only the exact value bold gives a bold font; any other value gives regular.
            If XMLFunctions.GetAttrib(node, "style") = "bold" Then style = FontStyle.Bold
            Dim cfont As Font = New Font(XMLFunctions.GetAttrib(node, "face"), _
              XMLFunctions.GetNumAttrib(node, "size"), style)

            numBacks = 0
            ' A Rect with a nonzero suit supplies that suit's pip rectangle in pipImg. A suit of 0
            ' makes a back, drawn at offset (5,5) on a white card.
            For Each node In root.SelectNodes("Images/Rect")
                Dim suit As Integer = XMLFunctions.GetNumAttrib(node, "suit")
                If suit <> 0 Then
                    ' this is a suit rectangle
                    pipImg(suit) = XMLFunctions.GetRectAttrib(node, "pip")
                Else
                    ' this is a card back
                    bmBack(numBacks) = New Bitmap(cardWidth, cardHeight)
                    Dim g As Graphics = Graphics.FromImage(bmBack(numBacks))
                    g.Clear(Color.White)
                    g.DrawImage( _
                        bmStart, 5, 5, XMLFunctions.GetRectAttrib(node, "back"), _
                        GraphicsUnit.Pixel)
                    ' Width and height minus one keep the right and bottom border lines inside the
                    ' bitmap, e.g. at x = 71 on a 72-wide card.
                    g.DrawRectangle(Pens.Black, 0, 0, _
                        cardWidth - 1, cardHeight - 1)
                    g.Dispose()
                    MakeCornersTransparent(bmBack(numBacks))
                    numBacks += 1
                End If
            Next node

            ' half-height bitmap used for the 180 rotation
            Dim halfHeight As Short = cardHeight / 2
            ' bmPip holds the top half of a card. halfHeight comes from VB division, which gives a
            ' Double that is rounded to even when stored as Short, so an odd height such as 97
            ' gives 48.
            Dim bmPip As New Bitmap(cardWidth, halfHeight)
            Dim gp As Graphics = Graphics.FromImage(bmPip)
            Dim rct As Rectangle = New Rectangle(0, 0, cardWidth, halfHeight)

            ' The outer loop runs suits 1 to 4 and the inner loop every Cards/Card, so each face
            ' definition is reused for all four suits with that suit's colour and pip.
            For suit = 1 To 4
                ' set the suit colour
                If suit = CardSharpEngine.Suit.Clubs Or suit = CardSharpEngine.Suit.Spades Then
                    brush.Color = Color.Black
                Else
                    brush.Color = redColor
                End If

                ' now move through each node in the Cards collection, using
                ' that to create an index into the cards array which holds
                ' the final composite card bitmaps.
                Dim nodeList = root.SelectNodes("Cards/Card")
                For Each node In nodeList
                    ' what card face bitmap are we making now?
                    Dim face As String = node.GetAttribute("face")
                    Dim iFace As Short
                    ' A numeric face n maps to n - 1 (2 gives 1, 10 gives 9). Q gives 11, K 12, A
                    ' 13, and any other text 10.
                    If IsNumeric(face) Then
                        iFace = CShort(face) - 1
                    Else
                        If face = "A" Then
                            iFace = 13
                        ElseIf face = "K" Then
                            iFace = 12
                        ElseIf face = "Q" Then
                            iFace = 11
                        Else
                            iFace = 10
                        End If
                    End If
                    ' this calculation is the index into the card array
                    ' providing the order in the cards ini file is correct
                    Dim crd As Short = iFace + (suit - 1) * 13
                    ' Slot = iFace + (suit - 1) * 13, so suit 1 fills 1 to 13 and suit 4 fills 40
                    ' to 52. For example, a Q of suit 2 lands at 11 + 13 = 24. Two Card entries
                    ' with the same face write to the same slot.
                    bmCards(crd) = New Bitmap(cardWidth, cardHeight)
                    Dim g As Graphics = Graphics.FromImage(bmCards(crd))
                    g.Clear(Color.White)
                    ' The attribute name is the lower-case suit name, e.g. clubs for Suit.Clubs,
                    ' and its rectangle is drawn at (2,4). Without that attribute the face text is
                    ' drawn in the suit colour.
                    If node.HasAttribute(CType(suit, Suit).ToString.ToLower) Then
                        ' made by an Image rectangle
                        Dim spriteRect As Rectangle = XMLFunctions.GetRectAttrib( _
                            node, CType(suit, Suit).ToString.ToLower)
                        g.DrawImage(bmStart, 2, 4, spriteRect, GraphicsUnit.Pixel)
                    Else
                        ' no image - so make the card face with GDI
                        g.DrawString(face, cfont, brush, facePos.X, facePos.Y)
                    End If

                    ' put the pip in big corner
                    Dim rNew As New Rectangle(2, 25, 12, 14)
                    ' The corner pip is scaled into a 12 by 14 box at (2,25), whatever the size of
                    ' its source rectangle.
                    g.DrawImage(bmStart, rNew, pipImg(suit), GraphicsUnit.Pixel)

                    ' draw pips as required
                    ' always sorted in descending size, other graphics copied on top
                    For Each n As XmlElement In node.ChildNodes
                        ' Children run in document order. A 180 child mirrors whatever the top
                        ' half holds at that point, including the corner pip and face, into the
                        ' bottom half; pip children after it appear only once.
                        Select Case n.GetAttribute("draw")
                            Case "pip"
                                Dim ptPos As Point = XMLFunctions.GetPointAttrib(n, "pos")
                                ' Pos is given in percent of card size and is centred on the pip;
                                ' see GetPosition.
                                Dim pt As Point = GetPosition(ptPos, pipImg(suit).Size)
                                g.DrawImage(bmStart, pt.X, pt.Y, _
                                    pipImg(suit), GraphicsUnit.Pixel)
                            Case "180"
                                ' copy the top half of the existing bitmap
                                gp.DrawImage(bmCards(crd), 0, 0, rct, _
                                    GraphicsUnit.Pixel)
                                ' flip it and draw into current graphics context
                                bmPip.RotateFlip( _
                                    System.Drawing.RotateFlipType.Rotate180FlipNone)
                                ' The rotated strip is drawn from halfHeight down, so the mirrored
                                ' top edge meets the card's bottom edge.
                                g.DrawImage(bmPip, 0, halfHeight)
                        End Select
                    Next

                    ' get all numbered cards have a number in middle
                    node = root.SelectSingleNode( _
                        "Images/Rect[@suit='" & suit & "']")
                    ' node now points to this suit's Images/Rect, and the For Each still advances
                    ' through its own enumerator. An attribute there named by the lower-case face,
                    ' e.g. 10, gives a sprite drawn at (15,14).
                    If node.HasAttribute(face.ToLower) Then
                        Dim spriteRect As Rectangle = XMLFunctions.GetRectAttrib( _
                            node, face.ToLower)
                        g.DrawImage(bmStart, 15, 14, spriteRect, GraphicsUnit.Pixel)
                    End If

                    ' now draw the a rectangle to indicate the edge of the card
                    ' and which cannot be bled
                    g.DrawRectangle(Pens.Black, 0, 0, _
                        cardWidth - 1, cardHeight - 1)
                    g.Dispose()

                    MakeCornersTransparent(bmCards(crd))
                Next
            Next
            ' The sprite sheet is released, and its file with it.
            bmStart.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a percentage position into the top-left corner that centres the image there. At 72 by
    ''' 96 with pos (50,25) and a 12 by 14 pip, x = 36 - 6 = 30 and y = 24 - 7 = 17.
    ''' </summary>
    Private Function GetPosition(ByVal pcntPt As Point, _
    ByVal imgSize As Size) As Point
        ' imgSize is size of GDI+ image in points
        ' pcntPt is position to put that image, set in percentages
        Dim x As Short = cardWidth * pcntPt.X / 100 - _
            imgSize.Width / 2
        Dim y As Short = cardHeight * pcntPt.Y / 100 - _
            imgSize.Height / 2
        Return New Point(x, y)
    End Function
    ''' <summary>
    ''' Edits the bitmap in place, using cardWidth and cardHeight for the far edges, so it must be
    ''' given a bitmap of card size. It clears the first three pixels of row 0 and column 0 at each
    ''' corner, plus one diagonal pixel, then adds two black pixels per corner.
    ''' </summary>
    Private Sub MakeCornersTransparent( _
    ByRef bm As Bitmap)
        Dim cNew As Color = Color.Transparent
        Dim cBlack As Color = Color.Black
        With bm
            ' put 3px radius round corner, missing the first 2 pixels,
            ' which I fill in with a small 1 pixel black circular border
            '
            ' NW
            Dim xMax As Short = cardWidth - 1
            Dim yMax As Short = cardHeight - 1
            Dim xy As Short
            For xy = 0 To 2
                .SetPixel(0, xy, cNew)
                .SetPixel(xy, 0, cNew)
                ' NE
                .SetPixel(cardWidth - 1 - xy, 0, cNew)
                .SetPixel(cardWidth - 1, xy, cNew)
                'SW
                .SetPixel(0, yMax - xy, cNew)
                .SetPixel(xy, yMax, cNew)
                ' SE
                .SetPixel(xMax - xy, 0, cNew)
                .SetPixel(xMax, xy, cNew)
                .SetPixel(xMax, yMax - xy, cNew)
                .SetPixel(xMax - xy, yMax, cNew)
            Next
            ' now the correction
            .SetPixel(1, 1, cNew)
            .SetPixel(xMax - 1, 1, cNew)
            .SetPixel(1, yMax - 1, cNew)
            .SetPixel(xMax - 1, yMax - 1, cNew)
            ' The black pixels at (1,2) and (2,1) join the cut border ends at (0,3) and (3,0) into
            ' a small rounded edge.
            .SetPixel(1, 2, cBlack)
            .SetPixel(2, 1, cBlack)
            .SetPixel(xMax - 2, 1, cBlack)
            .SetPixel(xMax - 1, 2, cBlack)
            .SetPixel(1, yMax - 2, cBlack)
            .SetPixel(2, yMax - 1, cBlack)
            .SetPixel(xMax - 2, yMax - 1, cBlack)
            .SetPixel(xMax - 1, yMax - 2, cBlack)
        End With
    End Sub
End Class
