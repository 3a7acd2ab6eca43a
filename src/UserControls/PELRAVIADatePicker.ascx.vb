Partial Class PELRAVIAControls_PELRAVIADatePicker
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Returns the posted text as typed; no date parsing happens here.
    ''' </summary>
    Public ReadOnly Property Text As String
        Get
            Return uxDate.Text
        End Get
    End Property

    ''' <summary>
    ''' Sets the inner text box's width; FrameworkInitialize has already created uxDate.
    ''' </summary>
    Public WriteOnly Property Width As Unit
        Set(value As Unit)
            uxDate.Width = value
        End Set
    End Property

End Class
