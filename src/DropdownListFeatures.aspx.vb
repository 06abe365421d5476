''' <summary>
''' Page that supplies a multi-select dropdown with three fixed value/text items, and reads the
''' selection and a hidden boolean flag when the button is clicked.
''' </summary>
Public Class DropdownListFeatures
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The list is rebuilt on every load, postbacks included, so the items never depend on view
        ' state.
        Dim CountList As List(Of CountryLists) = New List(Of CountryLists)
        CountList.Add(New CountryLists("PLUMBER1", "PLUMBER1 - PLUMBER NO. 1"))
        CountList.Add(New CountryLists("PLUMBER2", "PLUMBER2 - PLUMBER NO. 2"))
        CountList.Add(New CountryLists("PLUMBER3", "PLUMBER3 - PLUMBER NO. 3"))

        ' These strings must match the CountryLists property names exactly, because binding looks
        ' up the properties by name.
        ddlMulPlumber.DataValueField = "value"
        ddlMulPlumber.DataTextField = "text"

        ddlMulPlumber.DataSource = CountList

    End Sub

    Protected Sub button10_Click(ByVal Sender As Object, ByVal e As Syncfusion.JavaScript.Web.ButtonEventArgs)
        ' CBool accepts "True", "False" or numeric text; any other hidden field value throws
        ' InvalidCastException.
        Dim result As Boolean = CBool(HiddenField1.Value)
        Dim items() As String = ddlMulPlumber.SelectedItemsValue.ToArray()
    End Sub

    ''' <summary>
    ''' Value/text pair shaped for data binding.
    ''' </summary>
    Public Class CountryLists

        Public Property value() As String
            Get
                Return _value
            End Get
            Set(value As String)
                _value = value
            End Set
        End Property
        Dim _value As String
        Public Property text() As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
            End Set
        End Property
        Dim _text As String
        Public Sub New(cvalue As String, ctext As String)
            value = cvalue
            text = ctext
        End Sub

    End Class
End Class
