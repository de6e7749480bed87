''' <summary>
''' Checks the three NetCheck routines against small hand-built link lists, in which link i runs
''' from Fnode(i) to Tnode(i) and the link count is passed separately. Each test builds the arrays,
''' calls one or more routines, and asserts the count written back and, where given, the filled node
''' arrays. The expected results set the rules the routines must keep: a break point is listed once,
''' in link order, and -1 marks a Start or Goal that is on no link. They also expect zero links to
''' give zero and only the first count links to be read.
''' </summary>
Public Class NetCheckTests

    Private ReadOnly Check As New NetCheck.NetCheck

    <Fact>
    Public Sub LeftBreak_ListsSourcesThatNoLinkEnters()
        Dim Fnode() As String = {"S", "X", "A", "Y"}
        Dim Tnode() As String = {"A", "A", "G", "G"}
        Dim BreakNode() As String = {}
        Dim BCnt As Long

        ' The sources are S, X and Y, and only A and G are entered. S is the Start, so X and Y
        ' remain in the order they are first seen.
        Check.LeftBreak(Fnode, Tnode, 4, "S", BreakNode, BCnt)

        Assert.Equal(2L, BCnt)
        Assert.Equal(New String() {"X", "Y"}, BreakNode)
    End Sub

    <Fact>
    Public Sub RightBreak_ListsEndsThatNoLinkLeaves()
        Dim Fnode() As String = {"S", "A", "A", "A"}
        Dim Tnode() As String = {"A", "X", "G", "Y"}
        Dim BreakNode() As String = {}
        Dim BCnt As Long

        ' The ends are A, X, G and Y, and only S and A leave a link. G is the Goal, so X and Y
        ' remain.
        Check.RightBreak(Fnode, Tnode, 4, "G", BreakNode, BCnt)

        Assert.Equal(2L, BCnt)
        Assert.Equal(New String() {"X", "Y"}, BreakNode)
    End Sub

    <Fact>
    Public Sub LoopCheck_KeepsLinksOnTheLoop()
        ' The example in LoopCheck's comment, with C->D added for the reverse pass to peel.
        Dim Fnode() As String = {"A", "B", "C", "C"}
        Dim Tnode() As String = {"B", "C", "B", "D"}
        Dim FLoopRoute() As String = {}
        Dim TLoopRoute() As String = {}
        Dim LCnt As Long

        ' A->B only feeds the loop and C->D only leaves it, so both are peeled away. This leaves
        ' B->C and C->B.
        Check.LoopCheck(Fnode, Tnode, 4, FLoopRoute, TLoopRoute, LCnt)

        Assert.Equal(2L, LCnt)
        Assert.Equal(New String() {"B", "C"}, FLoopRoute)
        Assert.Equal(New String() {"C", "B"}, TLoopRoute)
    End Sub

    <Fact>
    Public Sub Breaks_GiveMinusOne_WhenStartIsNoSourceOrGoalEndsNoLink()
        Dim Fnode() As String = {"S", "A"}
        Dim Tnode() As String = {"A", "G"}
        Dim BreakNode() As String = {}
        Dim BCnt As Long

        ' G is used as Start here but leaves no link, so the result is -1, not 0.
        Check.LeftBreak(Fnode, Tnode, 2, "G", BreakNode, BCnt)
        Assert.Equal(-1L, BCnt)

        Check.RightBreak(Fnode, Tnode, 2, "S", BreakNode, BCnt)
        Assert.Equal(-1L, BCnt)
    End Sub

    <Fact>
    Public Sub Breaks_ListAPointWithSeveralLinksOnce()
        Dim Fnode() As String = {"S", "X", "X", "A", "B", "B"}
        Dim Tnode() As String = {"A", "A", "B", "Y", "Y", "G"}
        Dim BreakNode() As String = {}
        Dim BCnt As Long

        ' X starts two links and Y ends two, yet each is expected once.
        Check.LeftBreak(Fnode, Tnode, 6, "S", BreakNode, BCnt)
        Assert.Equal(New String() {"X"}, BreakNode)

        Check.RightBreak(Fnode, Tnode, 6, "G", BreakNode, BCnt)
        Assert.Equal(New String() {"Y"}, BreakNode)
    End Sub

    <Fact>
    Public Sub Checks_GiveZero_ForNoLinks()
        Dim Fnode() As String = {}
        Dim Tnode() As String = {}
        Dim Found() As String = {}
        ' The counts start at 5 so the asserts show that 0 is written back.
        Dim BCnt As Long = 5
        Dim LCnt As Long = 5

        Check.LeftBreak(Fnode, Tnode, 0, "S", Found, BCnt)
        Assert.Equal(0L, BCnt)

        BCnt = 5
        Check.RightBreak(Fnode, Tnode, 0, "G", Found, BCnt)
        Assert.Equal(0L, BCnt)

        Check.LoopCheck(Fnode, Tnode, 0, Found, Found, LCnt)
        Assert.Equal(0L, LCnt)
    End Sub

    <Fact>
    Public Sub Checks_ReadOnlyTheFirstACntLinks()
        ' Read whole, the links would give Y, Z and the loop S->A->G->S.
        Dim Fnode() As String = {"S", "A", "G", "Y"}
        Dim Tnode() As String = {"A", "G", "S", "Z"}
        Dim Found() As String = {}
        Dim Found2() As String = {}
        Dim Cnt As Long

        ' With a count of 2, only S->A and A->G are read.
        Check.LeftBreak(Fnode, Tnode, 2, "S", Found, Cnt)
        Assert.Equal(0L, Cnt)

        Check.RightBreak(Fnode, Tnode, 2, "G", Found, Cnt)
        Assert.Equal(0L, Cnt)

        Check.LoopCheck(Fnode, Tnode, 2, Found, Found2, Cnt)
        Assert.Equal(0L, Cnt)
    End Sub

    <Fact>
    Public Sub LoopCheck_GivesZero_ForAChainListedOutOfOrder()
        ' S->A->B->G, listed so that each pass takes several sweeps to peel it.
        Dim Fnode() As String = {"A", "B", "S"}
        Dim Tnode() As String = {"B", "G", "A"}
        Dim FLoopRoute() As String = {}
        Dim TLoopRoute() As String = {}
        Dim LCnt As Long

        Check.LoopCheck(Fnode, Tnode, 3, FLoopRoute, TLoopRoute, LCnt)

        Assert.Equal(0L, LCnt)
    End Sub

End Class
