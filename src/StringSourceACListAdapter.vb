Imports QuabeTro.Windows.Forms.AutoComplete.Interop
Imports System.Runtime.InteropServices

''' <summary>
''' Represents an adapter that adapts an instance of the <see cref="IStringSource"/> to <see cref="System.Runtime.InteropServices.UCOMIEnumString"/> and
''' <see cref="IACList"/> interfaces.
''' </summary>
Friend Class StringSourceACListAdapter
    Implements System.Runtime.InteropServices.UCOMIEnumString
    Implements IACList
    '
#Region "Member variables"
    '
    Private _Source As IStringSource
    ''' <summary>
    ''' This is the position of the next string to return, from 0 up to Count.
    ''' </summary>
    Private _Current As Integer
    '
#End Region
    '
#Region "Initialize"
    '
    ''' <summary>
    ''' Initializes a new instance of the <see cref="StringSourceACListAdapter"/> class.
    ''' </summary>
    ''' <param name="source">The string source.</param>
    Public Sub New(ByVal source As IStringSource)
        MyBase.New()
        If source Is Nothing Then
            Throw New ArgumentNullException("source")
        End If
        _Source = source
    End Sub
    '
#End Region
    '
#Region "Methods"
    '
    Public Sub Clone(ByRef ppenum As System.Runtime.InteropServices.UCOMIEnumString) Implements System.Runtime.InteropServices.UCOMIEnumString.Clone
        '
        ppenum = New StringSourceACListAdapter(Me._Source)
        ' The clone shares the same source but keeps its own position, starting from this
        ' one's.
        CType(ppenum, StringSourceACListAdapter)._Current = Me._Current
        '
    End Sub

    Public Function [Next](ByVal celt As Integer, ByVal rgelt() As String, ByRef pceltFetched As Integer) As Integer Implements System.Runtime.InteropServices.UCOMIEnumString.Next
        '
        pceltFetched = 0
        Try
            ' This is the number of strings left from the current position; zero or less means
            ' the enumeration is exhausted.
            Dim advanced As Integer = Me._Source.Count - Me._Current
            '
            If advanced > 0 Then
                '
                ' Get the requested elements
                '
                If advanced > celt Then
                    ' At most celt strings are returned. For example, with Count 10, position
                    ' 7 and celt 5, three strings are returned and the result is 1.
                    advanced = celt
                End If
                '
                Dim i As Integer
                ' rgelt is filled from index 0, so the caller's array must hold at least celt
                ' items.
                For i = 0 To advanced - 1
                    rgelt(i) = Me._Source.Item(Me._Current)
                    Me._Current += 1
                    pceltFetched += 1
                Next
                '
            End If
            ' The result is 0 (S_OK) when all celt strings were fetched and 1 (S_FALSE) when
            ' fewer were.
            If advanced = celt Then
                Return 0
            Else
                Return 1
            End If
            '
        Catch x As Exception
            If Switch.TraceError Then
                Trace.WriteLine(x.ToString, "AutoComplete")
            End If
            ' E_FAIL: the source failed, and pceltFetched counts the strings stored before it did.
            Return &H80004005
        End Try
        '
    End Function

    Public Function Reset() As Integer Implements System.Runtime.InteropServices.UCOMIEnumString.Reset
        ' This rewinds so that the next call to Next starts from the first string.
        Me._Current = 0
    End Function

    Public Function Skip(ByVal celt As Integer) As Integer Implements System.Runtime.InteropServices.UCOMIEnumString.Skip
        ' Skipping past the end clamps the position to Count, so Next then returns no strings,
        ' and the result is 1 (S_FALSE) because fewer than celt strings were skipped.
        Me._Current += celt
        If Me._Current > Me._Source.Count Then
            Me._Current = Me._Source.Count
            Return 1
        End If
    End Function

    ''' <summary>
    ''' There is no hierarchical expansion because the list is flat.
    ''' </summary>
    Public Sub Expand(ByVal pszExpand As String) Implements IACList.Expand
        ' do nothing
    End Sub
    '
#End Region
    '
End Class
