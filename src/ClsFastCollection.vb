' Keeps objects, each with an optional string key, in a doubly linked list with a head, a tail and
' a count, and reads them by 1-based position, by key, by object equality or by stepping. One
' shared PrvClsEnumerator holds a cursor made of the current node and its position. GetFirst,
' GetLast, GetNext, positional and keyed reads, Remove, Find and the class's own MoveNext and
' Current all move that cursor, so each of these calls changes where the next GetNext or MoveNext
' continues. Positional reads start from the front, the back or the cursor, whichever the counts
' show is nearest. Removal unlinks a node and flags it IsInvalid, so a cursor left on it starts
' over from the head. GetEnumerator gives each caller its own cursor.
Option Strict Off
Option Explicit On
Friend Class ClsFastCollection
    Implements System.Collections.IEnumerator
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' One list entry. PrecNodo and NextNodo point to the neighbours and are Nothing at the ends,
    ''' and KeyString holds the key from the two-argument Add. IsInvalid is set when Remove unlinks
    ''' the node; Remove leaves the node's own links in place.
    ''' </summary>
    Private Class PrvNodo

        Friend ObjRef As Object = Nothing
        Friend NextNodo As PrvNodo = Nothing
        Friend PrecNodo As PrvNodo = Nothing
        Friend KeyString As String = ""
        Friend IsInvalid As Boolean = False

    End Class

    ''' <summary>
    ''' Cursor over the list. CurrItem is the node last reached and CurrItemId is its 1-based
    ''' position, with -1 meaning no position. Head, tail and count are read from BaseRef on every
    ''' call, so the cursor sees Adds and Removes made after it was created.
    ''' </summary>
    Private Class PrvClsEnumerator
        Implements System.Collections.IEnumerator

        Private BaseRef As ClsFastCollection
        Private CurrItem As PrvNodo
        Private CurrItemId As Integer

        Friend Sub New(ByVal FastCollectionRef As ClsFastCollection)

            BaseRef = FastCollectionRef
            Reset()

        End Sub

        ''' <summary>
        ''' Moves the cursor to the head and returns its object. On an empty list the cursor ends
        ''' with no position and Nothing is returned.
        ''' </summary>
        Friend Function GetFirst() As Object

            CurrItem = BaseRef.FirstItem
            CurrItemId = 1

            If CurrItem Is Nothing Then
                CurrItemId = -1
                Return Nothing
            End If

            Return CurrItem.ObjRef

        End Function

        ''' <summary>
        ''' Works like GetFirst but starts at the tail, whose position equals the count.
        ''' </summary>
        Friend Function GetLast() As Object

            CurrItem = BaseRef.LastItem
            CurrItemId = BaseRef.ItemCount

            If CurrItem Is Nothing Then
                CurrItemId = -1
                Return Nothing
            End If

            Return CurrItem.ObjRef

        End Function

        Friend Function GetNext() As Object

            ' A removed node is flagged IsInvalid. After a Remove, and with no position (before
            ' GetFirst, after Reset or past the end), the next call starts at the first item.
            If CurrItem Is Nothing OrElse CurrItem.IsInvalid Then
                CurrItem = BaseRef.FirstItem
                CurrItemId = 1
            Else
                CurrItem = CurrItem.NextNodo
                CurrItemId = CurrItemId + 1
            End If

            If CurrItem Is Nothing Then
                CurrItemId = -1
                Return Nothing
            End If

            Return CurrItem.ObjRef

        End Function

        ''' <summary>
        ''' Returns the node at 1-based ItemId and leaves the cursor on it, so the next GetNext
        ''' continues after it. An ItemId outside 1 to Count walks off one end of the list, returns
        ''' Nothing and leaves no current node.
        ''' </summary>
        Default Friend ReadOnly Property GetNodoId(ByVal ItemId As Integer) As PrvNodo
            Get

                Dim NewLastCount As Integer, NewPrevCount As Integer

                If CurrItem Is Nothing Then
                    CurrItem = BaseRef.FirstItem
                    If CurrItem Is Nothing Then
                        Return Nothing
                    Else
                        CurrItemId = 1
                    End If
                End If

                ' The position stored for a removed node no longer matches the list, so the walk
                ' starts again from the head.
                If CurrItem.IsInvalid Then
                    GetFirst()
                    If CurrItem Is Nothing Then
                        Return Nothing
                    End If
                End If

                NewLastCount = BaseRef.ItemCount - ItemId
                NewPrevCount = Math.Abs(ItemId - CurrItemId)


                ' Choose the shortest walk. ItemId is the distance from the front, NewLastCount
                ' from the back, NewPrevCount from the saved cursor. With 100 items, cursor at 50
                ' and ItemId 55, these are 55, 45 and 5, so the walk goes 5 steps forward from the
                ' cursor. With ItemId 3 they are 3, 97 and 47, so it walks from the front.
                If ItemId < NewPrevCount Then
                    If ItemId < NewLastCount Then

                        CurrItem = BaseRef.FirstItem
                        CurrItemId = 1

                        Do While Not (CurrItemId = ItemId Or CurrItem Is Nothing)
                            CurrItem = CurrItem.NextNodo
                            CurrItemId = CurrItemId + 1
                        Loop

                        ' The walk stops either on reaching ItemId or on running past an end; the
                        ' second case is how an out-of-range index ends as Nothing.
                        If CurrItem Is Nothing Then
                            Return Nothing
                        End If
                        Return CurrItem

                    Else

                        CurrItem = BaseRef.LastItem
                        CurrItemId = BaseRef.ItemCount

                        Do While Not (CurrItemId = ItemId Or CurrItem Is Nothing)
                            CurrItem = CurrItem.PrecNodo
                            CurrItemId = CurrItemId - 1
                        Loop

                        If CurrItem Is Nothing Then
                            Return Nothing
                        End If
                        Return CurrItem

                    End If
                Else
                    If NewPrevCount < NewLastCount Then

                        ' The cursor can lie on either side of the target, so the direction of the
                        ' walk follows the comparison of CurrItemId with ItemId.
                        If CurrItemId < ItemId Then

                            Do While Not (CurrItemId = ItemId Or CurrItem Is Nothing)
                                CurrItem = CurrItem.NextNodo
                                CurrItemId = CurrItemId + 1
                            Loop

                        Else

                            Do While Not (CurrItemId = ItemId Or CurrItem Is Nothing)
                                CurrItem = CurrItem.PrecNodo
                                CurrItemId = CurrItemId - 1
                            Loop

                        End If

                        If CurrItem Is Nothing Then
                            Return Nothing
                        End If
                        Return CurrItem

                    Else

                        CurrItem = BaseRef.LastItem
                        CurrItemId = BaseRef.ItemCount

                        Do While Not (CurrItemId = ItemId Or CurrItem Is Nothing)
                            CurrItem = CurrItem.PrecNodo
                            CurrItemId = CurrItemId - 1
                        Loop

                        If CurrItem Is Nothing Then
                            Return Nothing
                        End If
                        Return CurrItem

                    End If
                End If

            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing both for an out-of-range index and for a stored Nothing, so a caller
        ''' cannot tell the two apart.
        ''' </summary>
        Friend ReadOnly Property Item(ByVal ItemId As Integer) As Object
            Get

                Dim GetNodo As PrvNodo = GetNodoId(ItemId)

                If GetNodo Is Nothing Then
                    Return Nothing
                End If

                Return GetNodo.ObjRef

            End Get
        End Property

        ''' <summary>
        ''' Lets the outer class read the node under the cursor during its key and object scans.
        ''' </summary>
        Friend ReadOnly Property CurrNodo() As PrvNodo
            Get
                Return CurrItem
            End Get
        End Property

        ''' <summary>
        ''' With no position, the next GetNext or MoveNext starts at the head.
        ''' </summary>
        Friend Sub Reset() Implements System.Collections.IEnumerator.Reset

            CurrItem = Nothing
            CurrItemId = -1

        End Sub

        Friend ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                If CurrItem Is Nothing Then
                    Return Nothing
                Else
                    Return CurrItem.ObjRef
                End If
            End Get
        End Property

        ''' <summary>
        ''' The first call after Reset starts at the head. Returning False also clears the position,
        ''' so a further call begins a new pass from the head.
        ''' </summary>
        Friend Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext

            If CurrItem Is Nothing Then
                CurrItem = BaseRef.FirstItem
                CurrItemId = 1
            Else
                CurrItem = CurrItem.NextNodo
                CurrItemId = CurrItemId + 1
            End If

            If CurrItem Is Nothing Then
                CurrItemId = -1
                Return False
            End If

            Return True

        End Function

    End Class

    ''' <summary>
    ''' FirstItem and LastItem are Nothing exactly when ItemCount is 0. Add, Remove and Clear keep
    ''' these three fields in step.
    ''' </summary>
    Private FirstItem As PrvNodo = Nothing
    Private LastItem As PrvNodo = Nothing
    Private ItemCount As Integer = 0

    Private PrvEnumerator As New PrvClsEnumerator(Me)

    ''' <summary>
    ''' Appends at the tail without walking the list. The new node also becomes the head only when
    ''' the list was empty.
    ''' </summary>
    Friend Sub Add(ByVal Obj As Object)

        Dim Nodo As New PrvNodo

        If FirstItem Is Nothing Then FirstItem = Nodo

        Nodo.ObjRef = Obj

        If Not LastItem Is Nothing Then
            LastItem.NextNodo = Nodo
            Nodo.PrecNodo = LastItem
        End If

        LastItem = Nodo

        ItemCount = ItemCount + 1

    End Sub

    ''' <summary>
    ''' Keys are not checked for duplicates, so several nodes can share a key, and keyed reads and
    ''' removals then reach only the first of them.
    ''' </summary>
    Friend Sub Add(ByVal Obj As Object, ByVal Key As String)

        Dim Nodo As New PrvNodo

        If FirstItem Is Nothing Then FirstItem = Nodo

        Nodo.ObjRef = Obj
        Nodo.KeyString = Key

        If Not LastItem Is Nothing Then
            LastItem.NextNodo = Nodo
            Nodo.PrecNodo = LastItem
        End If

        LastItem = Nodo

        ItemCount = ItemCount + 1

    End Sub

    Friend Function GetFirst() As Object

        Return PrvEnumerator.GetFirst()

    End Function

    Friend Function GetLast() As Object

        Return PrvEnumerator.GetLast()

    End Function

    ''' <summary>
    ''' Continues from the shared cursor, which indexed and keyed reads also move. For example,
    ''' after Item("b") in a list holding a, b, c, the next GetNext returns c.
    ''' </summary>
    Friend Function GetNext() As Object

        Return PrvEnumerator.GetNext()

    End Function

    ''' <summary>
    ''' The positional lookup also parks the shared cursor on the node. Once the node is flagged
    ''' IsInvalid, the next GetNext or indexed read starts over from the head. An out-of-range index
    ''' leaves the list unchanged.
    ''' </summary>
    Friend Sub Remove(ByVal Index As Integer)

        Dim Nodo As PrvNodo = PrvEnumerator.GetNodoId(Index)

        If Nodo Is Nothing Then Exit Sub

        ' Head and tail are moved by position before unlinking. With a single item both checks
        ' hold, so both end as Nothing.
        If Index = 1 Then
            FirstItem = FirstItem.NextNodo
        End If
        If Index = ItemCount Then
            LastItem = LastItem.PrecNodo
        End If

        If Not Nodo.PrecNodo Is Nothing Then Nodo.PrecNodo.NextNodo = Nodo.NextNodo
        If Not Nodo.NextNodo Is Nothing Then Nodo.NextNodo.PrecNodo = Nodo.PrecNodo

        Nodo.IsInvalid = True
        Nodo = Nothing

        ItemCount = ItemCount - 1

        Exit Sub

    End Sub

    ''' <summary>
    ''' Scans from the head and removes only the first node whose key matches, leaving the cursor on
    ''' that flagged node. When no key matches, the cursor ends with no position.
    ''' </summary>
    Friend Sub Remove(ByVal Key As String)

        If Count <= 0 Then Exit Sub

        PrvEnumerator.Reset()
        ' Count is above zero, so MoveNext lands on the head. Inside the loop CurrNodo is never
        ' Nothing, because the loop continues only while MoveNext returns True.
        PrvEnumerator.MoveNext()

        Do
            Dim Nodo As PrvNodo = PrvEnumerator.CurrNodo
            If Nodo.KeyString = Key Then
                If Nodo Is FirstItem Then FirstItem = Nodo.NextNodo
                If Nodo Is LastItem Then LastItem = Nodo.PrecNodo
                If Not Nodo.PrecNodo Is Nothing Then Nodo.PrecNodo.NextNodo = Nodo.NextNodo
                If Not Nodo.NextNodo Is Nothing Then Nodo.NextNodo.PrecNodo = Nodo.PrecNodo
                Nodo.IsInvalid = True
                Nodo = Nothing
                ItemCount = ItemCount - 1
                Exit Sub
            End If
        Loop While PrvEnumerator.MoveNext()

    End Sub

    ''' <summary>
    ''' Drops the head and tail without flagging the nodes IsInvalid. Resetting the cursor keeps
    ''' GetNext from following a node of the cleared list.
    ''' </summary>
    Friend Sub Clear()

        ItemCount = 0
        FirstItem = Nothing
        LastItem = Nothing
        PrvEnumerator.Reset()

    End Sub

    Default Friend ReadOnly Property Item(ByVal ItemId As Integer) As Object
        Get

            Return PrvEnumerator.Item(ItemId)

        End Get
    End Property

    ''' <summary>
    ''' Linear scan that returns the first matching key's object and leaves the cursor on that node.
    ''' When no key matches it returns Nothing, and the cursor ends with no position.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal Key As String) As Object
        Get
            If Count <= 0 Then Return Nothing

            PrvEnumerator.Reset()
            PrvEnumerator.MoveNext()

            Do
                Dim Nodo As PrvNodo = PrvEnumerator.CurrNodo
                If Nodo.KeyString = Key Then
                    Return PrvEnumerator.CurrNodo.ObjRef
                End If
            Loop While PrvEnumerator.MoveNext()

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Compares each stored object with SearchObject through its Equals. It returns the matching
    ''' node itself, not the stored object, and leaves the cursor on that node.
    ''' </summary>
    Friend Function Find(ByVal SearchObject As Object)

        If Count <= 0 Then Return Nothing

        PrvEnumerator.Reset()
        PrvEnumerator.MoveNext()

        Do
            Dim Nodo As PrvNodo = PrvEnumerator.CurrNodo
            If Nodo.ObjRef.Equals(SearchObject) Then
                Return PrvEnumerator.CurrNodo
            End If
        Loop While PrvEnumerator.MoveNext()

        Return Nothing

    End Function

    Friend ReadOnly Property Count() As Integer
        Get
            Return ItemCount
        End Get
    End Property

    ''' <summary>
    ''' Each call gets its own cursor, so a For Each loop neither moves the shared cursor nor is
    ''' moved by it, while it still reads the live list.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return New PrvClsEnumerator(Me)
    End Function

    ''' <summary>
    ''' The class's own IEnumerator members delegate to the shared cursor, so they share a position
    ''' with GetFirst, GetNext and the lookups.
    ''' </summary>
    Friend Sub Reset() Implements System.Collections.IEnumerator.Reset
        PrvEnumerator.Reset()
    End Sub

    Friend ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            Return PrvEnumerator.Current
        End Get
    End Property

    Friend Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        Return PrvEnumerator.MoveNext()
    End Function
End Class
