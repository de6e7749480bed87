''' <summary>
''' Reads a links file (one "From To" a line) and prints what LeftBreak, RightBreak and LoopCheck
''' find in it. Arguments: the links file, Start and Goal.
''' </summary>
Module Example

    Sub Main(ByVal args() As String)

        Dim Fnode() As String = {}
        Dim Tnode() As String = {}
        Dim ACnt As Long = 0

        For Each line As String In IO.File.ReadAllLines(args(0))
            Dim parts() As String = line.Split(CType(Nothing, Char()), StringSplitOptions.RemoveEmptyEntries)
            If parts.Length = 0 Then Continue For
            ACnt = ACnt + 1
            ReDim Preserve Fnode(ACnt - 1)
            ReDim Preserve Tnode(ACnt - 1)
            Fnode(ACnt - 1) = parts(0)
            Tnode(ACnt - 1) = parts(1)
        Next

        Dim Check As New NetCheck.NetCheck
        Dim LeftNode() As String = {}
        Dim RightNode() As String = {}
        Dim FLoopRoute() As String = {}
        Dim TLoopRoute() As String = {}
        Dim BCnt As Long
        Dim LCnt As Long

        Check.LeftBreak(Fnode, Tnode, ACnt, args(1), LeftNode, BCnt)
        Console.WriteLine("Left break points: " & Listed(LeftNode, BCnt, "Start " & args(1) & " leaves no link"))

        Check.RightBreak(Fnode, Tnode, ACnt, args(2), RightNode, BCnt)
        Console.WriteLine("Right break points: " & Listed(RightNode, BCnt, "Goal " & args(2) & " ends no link"))

        Check.LoopCheck(Fnode, Tnode, ACnt, FLoopRoute, TLoopRoute, LCnt)
        For i As Long = 0 To LCnt - 1
            FLoopRoute(i) = FLoopRoute(i) & "->" & TLoopRoute(i)
        Next
        Console.WriteLine("Loop links: " & Listed(FLoopRoute, LCnt))

    End Sub

    ' A count of -1 (Start or Goal is on no link) prints Missing instead of the list.
    Private Function Listed(ByVal Nodes() As String, ByVal Cnt As Long, Optional ByVal Missing As String = "") As String
        If Cnt = -1 Then Return Missing
        If Cnt = 0 Then Return "none"
        Return String.Join(" ", Nodes, 0, CInt(Cnt))
    End Function

End Module
