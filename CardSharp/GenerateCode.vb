Imports System.xml
Imports System.Text.RegularExpressions

Public Class GenerateCode

    Private Const COMMA As Char = ","c
    Private DQ As Char

    Private GL As ClassLibrary.GenLib
    Private XMLLib As ClassLibrary.XMLFunctions
    Private RuleDoc As New XmlDocument
    Private root As XmlNode
    Private RegExp As System.Text.RegularExpressions.Regex
    Private code As String


    Public Sub BiddingCode(ByVal RuleDocFile As String, ByVal OutFile As String)

        ' Generate code from XML file.

        Dim id As String
        Dim LogicNode As XmlElement
        Dim LogicNodes As XmlNodeList
        Dim RuleNode As XmlElement
        Dim RuleNodes As XmlNodeList

        Dim logics As New Collection
        DQ = """"

        Try
            RuleDoc.Load(RuleDocFile)
            root = RuleDoc.DocumentElement()
        Catch xmlerror As XmlException
            MsgBox(xmlerror.Message & " Line=" & CStr(xmlerror.LineNumber))
            Exit Sub
        Catch execError As Exception
            MsgBox(execError.Message)
            Exit Sub
        End Try

        code = "" ' start with empty code

        LogicNodes = root.SelectNodes("logic")
        For Each LogicNode In LogicNodes
            id = LogicNode.GetAttribute("id")
            logics.Add(id)
            ' Add comment if any
            Dim Comment As XmlElement
            Comment = LogicNode.SelectSingleNode("comment")
            If Not Comment Is Nothing Then AddLine("' " & Comment.InnerText)
            AddLine("Private Sub " & id & "()")
            RuleNodes = LogicNode.SelectNodes("rule")
            For Each RuleNode In RuleNodes
                ProcessBidRuleNode(RuleNode)
            Next
            AddLine("End Sub" & vbCrLf)
        Next

        ' Fix up the expressions
        code = Replace(code, " GE ", " >= ")
        code = Replace(code, " GT ", " > ")
        code = Replace(code, " LE ", " <= ")
        code = Replace(code, " LT ", " < ")
        code = Replace(code, " NE ", " <> ")

        ' Create the ProcessNextLogic sub
        Dim processlogic As String
        processlogic = "Private Sub ProcessNextLogic(byval id as String)"
        processlogic = processlogic & vbCrLf & "Select case id"
        For Each id In logics
            processlogic = processlogic & vbCrLf & "Case " & DQ & id & DQ & " : " & id & "()"
        Next
        processlogic = processlogic & vbCrLf & "End Select" & vbCrLf & "End Sub" & vbCrLf

        ' Now write out the generated code to the OutFile after the #Region statement.
        Dim generated As String
        generated = ClassLibrary.GenLib.GetFile(OutFile)
        If generated = "" Then
            MsgBox("Cannot open " & OutFile)
            Exit Sub
        End If
        Dim regionptr As Integer
        regionptr = InStr(generated, "#Region")
        Dim endptr As Integer
        endptr = InStr(generated, "#End")
        If regionptr = 0 Or endptr <= regionptr Then
            MsgBox("Cannot find place to insert generated code")
            Exit Sub
        End If
        regionptr = InStr(regionptr, generated, vbLf) ' step past end of line with #Region
        generated = Left(generated, regionptr) & processlogic & code & vbCrLf & Mid(generated, endptr)
        ClassLibrary.GenLib.PutFile(OutFile, generated)
        MsgBox("Successfully generated code in " & OutFile)
    End Sub

    Public Sub CardPlayCode(ByVal RuleDocFile As String, ByVal OutFile As String)

        ' Generate code from XML file.

        DQ = """"
        Dim id As String
        Dim LogicNode As XmlElement
        Dim LogicNodes As XmlNodeList
        Dim RuleNode As XmlElement
        Dim RuleNodes As XmlNodeList

        Try
            RuleDoc.Load(RuleDocFile)
            root = RuleDoc.DocumentElement()
        Catch xmlerror As XmlException
            MsgBox(xmlerror.Message & " Line=" & CStr(xmlerror.LineNumber))
            Exit Sub
        Catch execError As Exception
            MsgBox(execError.Message)
            Exit Sub
        End Try

        code = "" ' start with empty code

        LogicNodes = root.SelectNodes("logic")
        For Each LogicNode In LogicNodes
            id = LogicNode.GetAttribute("id")
            Dim Comment As XmlElement
            Comment = LogicNode.SelectSingleNode("comment")
            If Not Comment Is Nothing Then AddLine("' " & Comment.InnerText)
            AddLine("Private Sub " & id & "()")
            AddLine("Dim suit as Suit")
            RuleNodes = LogicNode.SelectNodes("rule")
            For Each RuleNode In RuleNodes
                ProcessPlayRuleNode(RuleNode)
            Next
            AddLine("End Sub" & vbCrLf)
        Next

        ' Fix up the expressions
        code = Replace(code, " GE ", " >= ")
        code = Replace(code, " GT ", " > ")
        code = Replace(code, " LE ", " <= ")
        code = Replace(code, " LT ", " < ")
        code = Replace(code, " NE ", " <> ")

        ' Now write out the generated code to the OutFile after the #Region statement.
        Dim generated As String
        generated = ClassLibrary.GenLib.GetFile(OutFile)
        If generated = "" Then
            MsgBox("Cannot open " & OutFile)
            Exit Sub
        End If
        Dim regionptr As Integer
        regionptr = InStr(generated, "#Region")
        Dim endptr As Integer
        endptr = InStr(generated, "#End")
        If regionptr = 0 Or endptr <= regionptr Then
            MsgBox("Cannot find place to insert generated code")
            Exit Sub
        End If
        regionptr = InStr(regionptr, generated, vbLf) ' step past end of line with #Region
        generated = Left(generated, regionptr) & code & vbCrLf & Mid(generated, endptr)
        ClassLibrary.GenLib.PutFile(OutFile, generated)
        MsgBox("Successfully generated code in " & OutFile)
    End Sub

    Private Sub ProcessBidRuleNode(ByVal RuleNode As XmlElement, Optional ByVal SubRule As Boolean = False)

        ' Process a Rule node of bidding logic

        Dim bid As String
        Dim shortbid As String
        Dim suit As String
        Dim condition As String

        ' See if rule is in a FOR SUIT loop
        suit = ClassLibrary.XMLFunctions.GetAttrib(RuleNode, "forsuit")
        If suit.Length Then AddLine("For suit = 1 to 4")

        ' See if the rule begins with an If statement
        condition = ClassLibrary.XMLFunctions.GetNodeText(RuleNode, "c")
        If condition.Length Then
            ' Make replacements if any
            condition = DoReplacements(condition)
            AddLine("If " & condition & " Then")
        End If

        ' First process any subrules
        Dim SubRuleNode As XmlElement
        For Each SubRuleNode In RuleNode.SelectNodes("rule")
            ProcessBidRuleNode(SubRuleNode, True)
        Next

        bid = ClassLibrary.XMLFunctions.GetNodeText(RuleNode, "bid")
        ' Make replacements if any (only applies to multi-expressions)
        If InStr(bid, "(") <> 0 Then bid = DoReplacements(bid)
        If bid.Length Then
            ' Now just generate the SetBid statement. We don't need to append the current
            ' Logic or Bid since we track those implicitly in the RuleString when the
            ' bid rule is created and applied.
            Dim bidexp As String
            If bid.StartsWith("Game") Then
                bidexp = "BidGame" & Mid(bid, 5)
            ElseIf bid.StartsWith("(") Then
                bidexp = Mid(bid, 2, Len(bid) - 2)
            ElseIf bid = "PASS" Then
                bidexp = bid
            ElseIf bid.Length <= 3 And InStr(bid, "x") = 0 Then
                ' Have to surround simple bids with double quotes
                bidexp = DQ & bid & DQ
            ElseIf bid.StartsWith("+") Then
                ' Get the suit from parens after +
                shortbid = Mid(bid, 3)
                If shortbid.StartsWith("(") And shortbid.EndsWith(")") Then shortbid = Mid(shortbid, 2, shortbid.Length - 2)
                bidexp = "RaiseBid(" & Mid(bid, 2, 1) & "," & shortbid & ")"
            Else
                bid = Replace(bid, "x", "xSuit")
                shortbid = Mid(bid, 2)
                If shortbid.StartsWith("(") And shortbid.EndsWith(")") Then shortbid = Mid(shortbid, 2, shortbid.Length - 2)
                bidexp = "MakeBid(" & Left(bid, 1) & "," & shortbid & ")"
            End If
            AddLine("ThisBid.Bid = " & bidexp)

            ' Now handle the NEXT element which looks like:
            '   next="Opening"
            '   <next>Opening</next>
            Dim nexttxt As String
            nexttxt = ClassLibrary.XMLFunctions.GetNodeText(RuleNode, "next")
            If nexttxt.Length Then
                AddLine("ThisBid.NextLogic = " & DQ & nexttxt & DQ)
            End If

            ' Now handle the COMMENT element in same way as NEXT
            nexttxt = ClassLibrary.XMLFunctions.GetNodeText(RuleNode, "comment")
            If nexttxt.Length Then
                AddLine("ThisBid.Comment = " & DQ & nexttxt & DQ)
            End If

            ' And finally, allow one bid per logic
            If SubRule Or Not (RuleNode.NextSibling Is Nothing) Then
                AddLine("Exit Sub")
            End If
        End If

        If condition.Length Then AddLine("End If")

        If suit.Length Then AddLine("Next")
    End Sub

    Private Sub ProcessPlayRuleNode(ByVal RuleNode As XmlElement, Optional ByVal SubRule As Boolean = False)

        ' Process a Rule node of Card Play logic

        Dim suit As String
        Dim condition As String
        Dim comment As String

        ' See if rule is in a FOR SUIT loop
        suit = ClassLibrary.XMLFunctions.GetAttrib(RuleNode, "forsuit")
        If suit.Length Then
            AddLine("For suit = 1 to 4")
            If suit = "nontrump" Then AddLine("If suit <> ce.TrumpSuit Then")
        End If

        ' See if the rule begins with an If statement
        condition = ClassLibrary.XMLFunctions.GetNodeText(RuleNode, "c")
        If condition.Length Then
            ' Make replacements if any
            condition = DoReplacements(condition)
            AddLine("If " & condition & " Then")
        End If

        ' Now handle the COMMENT element (used to set card explanation property)
        comment = ClassLibrary.XMLFunctions.GetNodeText(RuleNode, "comment")
        If comment.Length Then AddLine("Comment = " & DQ & comment & DQ)

        ' Do subrules
        Dim SubRuleNode As XmlElement
        For Each SubRuleNode In RuleNode.SelectNodes("rule")
            ProcessPlayRuleNode(SubRuleNode, True)
        Next


        ' Now handle the PLAY element which looks like:
        '   <play>
        '       <idx bidtxt="1N" idx="5"/>
        '   </play>
        Dim playxml As String
        playxml = ClassLibrary.XMLFunctions.GetNodeText(RuleNode, "play")
        playxml = DoReplacements(playxml)

        ' Now generate the ThisCard statement
        If playxml.Length Then
            AddLine("ThisCard = " & playxml)

            ' Handle SUBRULE and final Rule in rule group.
            If SubRule Or Not (RuleNode.NextSibling Is Nothing) Then AddLine("If Not ThisCard is Nothing then Exit Sub")
        End If

        If condition.Length Then AddLine("End If")


        If suit.Length Then
            If suit = "nontrump" Then AddLine("End If")
            AddLine("Next")
        End If
    End Sub

    Private Sub AddLine(ByVal txt As String)
        code = code & vbCrLf & txt
    End Sub

    Private Function DoReplacements(ByVal txt As String) As String
        Dim swap As XmlElement
        Dim swaps As XmlNodeList
        Dim origNode As String

        ' Make replacements in an expression. Replacements are listed as <swap> elements
        ' in the Replacements element, like this:
        '  <Replacements>
        '     <swap>
        '         <orig>minsuit</orig>
        '         <new>min(spades,heart)</new>
        '     </swap>
        '     ....
        '   </Replacements>

        swaps = root.SelectNodes("Replacements/swap")
        For Each swap In swaps
            origNode = ClassLibrary.XMLFunctions.GetNodeText(swap, "orig")
            If InStr(origNode, "(") = 0 Then origNode = "(" & origNode & ")"
            txt = System.Text.RegularExpressions.Regex.Replace(txt, origNode, ClassLibrary.XMLFunctions.GetNodeText(swap, "new"))
        Next
        DoReplacements = txt
        Exit Function
    End Function
End Class
