''' <summary>
''' Checks a directed network given as two parallel arrays of node names, where entry i of each
''' array is the start and the end of one arc. LeftBreak lists nodes, other than the start, that
''' begin arcs but are the end of none. RightBreak mirrors it for nodes, other than the goal, that
''' end arcs but begin none. Both return a count of -1 when the named node never appears on the
''' expected side. LoopCheck gives each distinct name an integer index and calls TopArc twice, once
''' forward and once with arc directions swapped. It reports the arcs that neither pass could peel
''' away, and every result is returned through ByRef arguments.
''' </summary>
Public Class NetCheck

    ''' <summary>
    ''' Fnode and Tnode must hold at least ACnt entries from index 0. Example: arcs S→A, X→A, A→G
    ''' with Start S. S is skipped and sets flg. No arc ends at X, so X is listed. A is the end of
    ''' S→A, so it is not. The result is BreakNode = {X} and BCnt = 1.
    ''' </summary>
    Public Sub LeftBreak(ByRef Fnode() As String, _
                     ByRef Tnode() As String, _
                     ByVal ACnt As Long, _
                     ByVal Start As String, _
                     ByRef BreakNode() As String, _
                     ByRef BCnt As Long)

        '////////////////////////////////////////////////////////////
        '///                                                      ///
        '///           左側破断チェック用サブルーチン             ///
        '///                    2003.9.12                         ///
        '////////////////////////////////////////////////////////////
        '///--------------------入力変数にて---------       ---------
        '*Fnode(: )..入力アーク始端データ(文字列）
        '*Tnode(: )..入力アーク終端データ(文字列）
        '*ACnt      ..入力アーク数
        '*Start     ..スタートノード名称
        '///----------------出力変数にて----   --------------------
        '*BreakNode(:).. 左側破断点ノードデータ(文字列）
        '*BCnt........... 左側破断点ノード数
        '///--------------------------------------------------------

        Dim flg As Boolean
        Dim flg2 As Boolean 'ノードの所属フラグ   偽（無）　真（有）
        Dim flg3 As Boolean '破断点配列所属フラグ 偽（無）　真（有）
        Dim i As Long
        Dim j As Long

        flg = False
        BCnt = 0
        ' With no arcs the count stays 0, not -1, so an empty network is not reported as missing
        ' its start node.
        If ACnt <= 0 Then Exit Sub

        '******************始端ノードを検索（スタートノードは除外する）

        For i = 0 To ACnt - 1

            flg2 = False

            ' A node that starts several arcs is tested once per arc; the duplicate filter below
            ' keeps it in the list only once.
            If Fnode(i) <> Start Then  'Start と不一致

                ' This search runs over all arc ends for each arc, so the whole check takes on the
                ' order of ACnt squared comparisons.
                For j = 0 To ACnt - 1

                    If Fnode(i) = Tnode(j) Then  '始端ノード＝終端ノードが存在する
                        flg2 = True
                        Exit For
                    End If

                Next

                '破断点リストを作成

                If flg2 = False Then '破断点だ

                    '破断点配列　不所属のとき[追加]
                    flg3 = False
                    ' This linear search keeps each break node once, however many arcs start from
                    ' it.
                    If BCnt > 0 Then
                        For j = 0 To BCnt - 1
                            If BreakNode(j) = Fnode(i) Then  'ノードは現存中のため処理を保留
                                flg3 = True
                                Exit For
                            End If
                        Next
                    End If

                    If flg3 = False Then

                        BCnt = BCnt + 1
                        ' BreakNode grows by one only when a node is added, so with no break nodes
                        ' it keeps whatever contents the caller passed in.
                        ReDim Preserve BreakNode(BCnt - 1)
                        BreakNode(BCnt - 1) = Fnode(i)

                    End If

                End If

            Else  'Start と一致

                ' flg only records that Start begins at least one arc; a Start that appears only
                ' as an arc end still leads to -1.
                flg = True

            End If

        Next

        ' The -1 replaces the count even when break nodes were collected, and those entries stay
        ' in BreakNode, so callers must test for -1 before reading the array.
        If flg = False Then
            BCnt = -1
        End If

    End Sub

    ''' <summary>
    ''' Example: arcs S→A, A→Y, A→G with Goal G. Y begins no arc, so it is listed. A begins arcs, so
    ''' it is not. G is skipped and sets flg. The result is BreakNode = {Y} and BCnt = 1.
    ''' </summary>
    Public Sub RightBreak(ByRef Fnode() As String, _
                     ByRef Tnode() As String, _
                     ByVal ACnt As Long, _
                     ByVal Goal As String, _
                     ByRef BreakNode() As String, _
                     ByRef BCnt As Long)

        '////////////////////////////////////////////////////////////
        '///                                                      ///
        '///           右側破断チェック用サブルーチン             ///
        '///                    2003.9.12                         ///
        '////////////////////////////////////////////////////////////
        '///--------------------入力変数にて---------       ---------
        '*Fnode(: )..入力アーク始端データ(文字列）
        '*Tnode(: )..入力アーク終端データ(文字列）
        '*ACnt      ..入力アーク数
        '*Goal     ..ゴールノード名称
        '///----------------出力変数にて----   --------------------
        '*BreakNode(:).. 右側破断点ノードデータ(文字列）
        '*BCnt........... 右側破断点ノード数
        '///--------------------------------------------------------
        Dim flg As Boolean
        Dim flg2 As Boolean 'ノードの所属フラグ   偽（無）　真（有）
        Dim flg3 As Boolean '破断点配列所属フラグ 偽（無）　真（有）
        Dim i As Long
        Dim j As Long

        flg = False
        BCnt = 0
        If ACnt <= 0 Then Exit Sub

        '******************終端ノードを検索（ゴールノードは除外する）

        For i = 0 To ACnt - 1

            flg2 = False

            ' An end node matching Goal is never tested; it only sets flg in the Else branch.
            If Tnode(i) <> Goal Then

                For j = 0 To ACnt - 1

                    If Tnode(i) = Fnode(j) Then  '終端ノード＝始端ノードが存在する
                        flg2 = True
                        Exit For
                    End If

                Next

                '破断点リストを作成

                If flg2 = False Then '破断点だ

                    '破断点配列　不所属のとき[追加]
                    flg3 = False
                    If BCnt > 0 Then
                        For j = 0 To BCnt - 1
                            If BreakNode(j) = Tnode(i) Then  'ノードは現存中のため処理を保留
                                flg3 = True
                                Exit For
                            End If
                        Next
                    End If

                    If flg3 = False Then

                        BCnt = BCnt + 1
                        ReDim Preserve BreakNode(BCnt - 1)
                        BreakNode(BCnt - 1) = Tnode(i)

                    End If

                End If

            Else  'Goal と一致

                ' flg turns true only when Goal is the end of some arc; a Goal seen only as a
                ' start still yields -1.
                flg = True

            End If

        Next

        If flg = False Then
            BCnt = -1
        End If

    End Sub

    ''' <summary>
    ''' Returns each qualifying arc as a start name in FLoopRoute and an end name in TLoopRoute at
    ''' the same position. The output arrays are resized only when at least one arc qualifies.
    ''' </summary>
    Public Sub LoopCheck(ByRef Fnode() As String, _
                        ByRef Tnode() As String, _
                        ByVal ACnt As Long, _
                        ByRef FLoopRoute() As String, _
                        ByRef TLoopRoute() As String, _
                        ByRef LCnt As Long)

        '////////////////////////////////////////////////////////////
        '///                                                      ///
        '///           ループチェック用サブルーチン               ///
        '///                    2003.11.28                        ///
        '////////////////////////////////////////////////////////////
        '///--------------------入力変数にて---------       ---------
        '*Fnode(: )..入力アーク始端データ(文字列）
        '*Tnode(: )..入力アーク終端データ(文字列）
        '*ACnt      ..入力アーク数
        '///----------------出力変数にて----   --------------------
        '*FLoopRoute(:), TLoopRoute(:).. ループルートデータ(文字列）
        '*LCnt...........  ループルート数
        '///--------------------------------------------------------
        Dim flg As Boolean 'ノードの所属フラグ   偽（無）　真（有）
        Dim NCnt As Long
        Dim i As Long
        Dim j As Long
        Dim FI() As Long
        Dim TI() As Long
        Dim Nodes() As String
        Dim Mark1() As Boolean
        Dim Mark2() As Boolean

        Dim Mcnt As Long


        LCnt = 0

        If ACnt <= 0 Then Exit Sub

        '******************ノード数を計測

        NCnt = 1
        ' Seeding with Fnode(0) gives the first search one entry to compare against; the first
        ' pass of the loop then finds that entry and adds nothing.
        ReDim Nodes(0)
        Nodes(0) = Fnode(0)

        For i = 0 To ACnt - 1

            flg = False

            For j = 0 To NCnt - 1

                If Fnode(i) = Nodes(j) Then
                    flg = True
                    Exit For
                End If

            Next

            If flg = False Then

                NCnt = NCnt + 1
                ReDim Preserve Nodes(NCnt - 1)
                Nodes(NCnt - 1) = Fnode(i)

            End If

        Next

        ' Names that appear only as arc ends are added after all start names, so every name in
        ' either array gets an index in Nodes.
        For i = 0 To ACnt - 1

            flg = False

            For j = 0 To NCnt - 1

                If Tnode(i) = Nodes(j) Then
                    flg = True
                    Exit For
                End If

            Next

            If flg = False Then

                NCnt = NCnt + 1
                ReDim Preserve Nodes(NCnt - 1)
                Nodes(NCnt - 1) = Tnode(i)

            End If

        Next


        '*******************出弧･入弧ノード番号を検出

        ReDim FI(ACnt - 1)
        ReDim TI(ACnt - 1)
        ReDim Mark1(ACnt - 1)
        ReDim Mark2(ACnt - 1)

        ' Each lookup succeeds because every name was collected above; FI and TI give each arc's
        ' end points as positions in Nodes, which is the form TopArc needs.
        For i = 0 To ACnt - 1

            For j = 0 To NCnt - 1
                If Fnode(i) = Nodes(j) Then
                    FI(i) = j
                    Exit For
                End If
            Next

            For j = 0 To NCnt - 1
                If Tnode(i) = Nodes(j) Then
                    TI(i) = j
                    Exit For
                End If
            Next

        Next

        ' Forward pass: Mark1 stays true for arcs that cannot be peeled by repeatedly removing
        ' arcs whose start node has no remaining incoming arc.
        Call TopArc(ACnt, NCnt, FI, TI, Mark1, Mcnt)

        ' If every arc was peeled, the network has no cycle, so the reverse pass is skipped and
        ' the output arrays are left untouched.
        If Mcnt >= ACnt Then
            LCnt = 0
            Exit Sub
        End If

        ' With TI and FI swapped, TopArc counts outgoing arcs instead and peels from nodes with no
        ' remaining outgoing arc; Mark2 stays true for arcs that cannot be peeled that way.
        Call TopArc(ACnt, NCnt, TI, FI, Mark2, Mcnt)


        '*******************ループルートを検索

        LCnt = 0

        For i = 0 To ACnt - 1

            ' Example: arcs A→B, B→C, C→B, C→D give indices A0 B1 C2 D3. The forward pass peels
            ' only A→B, so Mark1 = F,T,T,T. The reverse pass peels only C→D, so Mark2 = T,T,T,F.
            ' That leaves B→C and C→B, with LCnt = 2.
            If Mark1(i) = True And Mark2(i) = True Then

                LCnt = LCnt + 1
                ReDim Preserve FLoopRoute(LCnt - 1)
                ReDim Preserve TLoopRoute(LCnt - 1)
                FLoopRoute(LCnt - 1) = Nodes(FI(i))
                TLoopRoute(LCnt - 1) = Nodes(TI(i))

            End If

        Next

    End Sub


    ''' <summary>
    ''' Peels arcs in the manner of a topological sort. Mcnt returns how many arcs were removed, and
    ''' FMark stays true only for arcs that were never removed.
    ''' </summary>
    Private Sub TopArc(ByVal Acnt As Long, _
                       ByVal Ncnt As Long, _
                       ByRef FnodeI() As Long, _
                       ByRef TnodeI() As Long, _
                       ByRef FMark() As Boolean, _
                       ByRef Mcnt As Long)

        '////////////////////////////////////////////////////////////
        '///                                                      ///
        '///           循環アーク計測用サブルーチン               ///
        '///                    2003.11.28                        ///
        '////////////////////////////////////////////////////////////
        '///--------------------入力変数にて---------       ---------
        '*FnodeI()  ..アーク始端ノード番号
        '*TnodeI()  ..アーク終端ノード番号
        '*Acnt      ..アーク数
        '*Ncnt      ..ノード数
        '///----------------出力変数にて----   --------------------
        '*FMark     ..有向アーク:終始端マーク
        '*Mcnt      ..有向アーク数
        '///--------------------------------------------------------

        Dim Route() As Long
        Dim InArc() As Long
        Dim InFound As Boolean
        Dim NI As Long
        Dim i As Long
        Dim IAI As Long

        ReDim InArc(Ncnt - 1)

        '各ノードに掛かる終端アーク数を計測

        For i = 0 To Ncnt - 1
            InArc(i) = 0
        Next

        ' Each value in TnodeI must lie in 0 to Ncnt-1, because it indexes InArc directly.
        For i = 0 To Acnt - 1
            IAI = TnodeI(i)
            InArc(IAI) = InArc(IAI) + 1
        Next

        '全アークが循環中にあることを表す論理配列を設定

        ReDim FMark(Acnt - 1)

        For i = 0 To Acnt - 1
            FMark(i) = True
        Next

        '入弧なしアークを検出

        ReDim Route(Acnt - 1)
        Mcnt = 0

        ' Each sweep can free arcs later in the same sweep, because removing an arc lowers its end
        ' node's count at once. Any sweep that removes an arc leaves fewer marked arcs, so the
        ' loop ends after at most Acnt+1 sweeps.
        Do
            InFound = False

            For i = 0 To Acnt - 1

                If FMark(i) = True Then

                    NI = FnodeI(i)

                    If InArc(NI) = 0 Then  '入弧なしの始端ノードにかかるアークを検出

                        Mcnt = Mcnt + 1
                        Route(Mcnt - 1) = i
                        IAI = TnodeI(i)
                        ' Lowering the end node's count lets arcs leaving that node qualify once
                        ' all of the node's incoming arcs are gone.
                        InArc(IAI) = InArc(IAI) - 1
                        FMark(i) = False
                        InFound = True

                    End If

                End If

            Next

            ' A sweep that removes nothing means every remaining marked arc starts at a node still
            ' fed by another marked arc.
            If InFound = False Then
                Exit Do
            End If

        Loop


    End Sub


End Class
