Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' A table field: its values, captions and HTML attributes
    '
    Public Class cField

        Public TblVar As String

        Public FldName As String

        Public FldType As TypeCode

        Public FldCaption As String

        Public FldErrMsg As String = ""

        Public FldTitle As String = ""

        Public FldTagCaptions() As String = {}

        Public FldIsDetailKey As Boolean = False

        Public Visible As Boolean = True

        Public [ReadOnly] As Boolean = False

        Public CustomMsg As String = ""

        ''' <summary>
        ''' Holds whichever of FormValue, QueryStringValue or DbValue was set last.
        ''' </summary>
        Public CurrentValue As Object

        Public OldValue As Object

        Public ViewValue As Object

        Public EditValue As Object

        ''' <summary>
        ''' "" means no link; LinkAttributes then renders nothing.
        ''' </summary>
        Public HrefValue As Object = ""

        Public TooltipValue As Object = ""

        Public ViewCustomAttributes As String = ""

        Public EditCustomAttributes As String = ""

        Public LinkCustomAttributes As String = ""

        Public CellCustomAttributes As String = ""

        Public ViewAttrs As New Dictionary(Of String, String)

        Public EditAttrs As New Dictionary(Of String, String)

        Public LinkAttrs As New Dictionary(Of String, String)

        Public CellAttrs As New Dictionary(Of String, String)

        Public Upload As cUpload

        Public UploadPath As String

        Private m_FormValue As Object

        Private m_QueryStringValue As Object

        Private m_DbValue As Object

        Public Sub New(ByVal tblVar As String, ByVal fldName As String, ByVal fldType As TypeCode, ByVal caption As String)
            Me.TblVar = tblVar
            Me.FldName = fldName
            Me.FldType = fldType
            FldCaption = caption
        End Sub

        ' Setting the form, query string or database value also sets the current value
        Public Property FormValue() As Object
            Get
                Return m_FormValue
            End Get
            Set(ByVal v As Object)
                ' Each setter also overwrites CurrentValue, so the order in which the form, query
                ' string and database values are loaded decides which one wins. OldValue is never
                ' touched by them.
                m_FormValue = v
                CurrentValue = v
            End Set
        End Property

        Public Property QueryStringValue() As Object
            Get
                Return m_QueryStringValue
            End Get
            Set(ByVal v As Object)
                m_QueryStringValue = v
                CurrentValue = v
            End Set
        End Property

        Public Property DbValue() As Object
            Get
                Return m_DbValue
            End Get
            Set(ByVal v As Object)
                m_DbValue = v
                CurrentValue = v
            End Set
        End Property

        ' Kept in the session (the master key of a detail table)
        Public Property SessionValue() As Object
            Get
                ' For ApplicationDetails.ApplicationID the key is
                ' "Travel_System_Centralized_ApplicationDetails_ApplicationID_SessionValue". It
                ' lives for the whole session and is Nothing until set.
                Return ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_" & FldName & "_SessionValue")
            End Get
            Set(ByVal v As Object)
                ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_" & FldName & "_SessionValue") = v
            End Set
        End Property

        ' Caption of the i-th tag value (1-based), empty when there is none
        Public Function FldTagCaption(ByVal i As Integer) As String
            ' With FldTagCaptions {"No", "Yes"}, FldTagCaption(2) gives "Yes", while 0 and 3 give
            ' "".
            If i < 1 OrElse i > FldTagCaptions.Length Then Return ""
            Return FldTagCaptions(i - 1)
        End Function

        ''' <summary>
        ''' The custom text is added raw. Each attribute with a non-empty value is HTML-encoded and
        ''' quoted, and empty ones are skipped: {title: "A&amp;B", class: ""} gives '
        ''' title="A&amp;amp;B"'. The leading space lets the result follow a tag name directly.
        ''' </summary>
        Friend Shared Function RenderAttrs(ByVal custom As String, ByVal attrs As Dictionary(Of String, String)) As String
            Dim s As String = ""
            If ew_NotEmpty(custom) Then s = " " & custom
            For Each kv As KeyValuePair(Of String, String) In attrs
                If ew_NotEmpty(kv.Value) Then s &= " " & kv.Key & "=""" & HttpUtility.HtmlAttributeEncode(kv.Value) & """"
            Next
            Return s
        End Function

        Public ReadOnly Property ViewAttributes() As String
            Get
                Return RenderAttrs(ViewCustomAttributes, ViewAttrs)
            End Get
        End Property

        Public ReadOnly Property EditAttributes() As String
            Get
                Return RenderAttrs(EditCustomAttributes, EditAttrs)
            End Get
        End Property

        Public ReadOnly Property CellAttributes() As String
            Get
                Return RenderAttrs(CellCustomAttributes, CellAttrs)
            End Get
        End Property

        ' href and the link attributes, or nothing when there is no link
        Public ReadOnly Property LinkAttributes() As String
            Get
                If ew_Empty(HrefValue) Then Return ""
                ' The href is encoded the same way as the other attributes and comes before the
                ' link's custom and dictionary attributes.
                Return " href=""" & HttpUtility.HtmlAttributeEncode(Convert.ToString(HrefValue)) & """" & RenderAttrs(LinkCustomAttributes, LinkAttrs)
            End Get
        End Property

        Public Sub ResetAttrs()
            ViewAttrs.Clear()
            EditAttrs.Clear()
            LinkAttrs.Clear()
            CellAttrs.Clear()
        End Sub

        ' Put the value, converted to the field's type, into rs (the default when it is empty)
        Public Sub SetDbValue(ByVal rs As OrderedDictionary, ByVal value As Object, ByVal def As Object, ByVal skip As Boolean)
            ' With skip set, rs is left without this key at all.
            If skip Then Exit Sub
            If ew_Empty(value) Then
                rs(FldName) = def
            Else
                ' Conversion uses the invariant culture: "3" becomes 3 for an Int32 field, but
                ' "abc" for Int32, or "1" for a Boolean field, throws FormatException.
                rs(FldName) = Convert.ChangeType(value, FldType, Globalization.CultureInfo.InvariantCulture)
            End If
        End Sub
    End Class

End Class
