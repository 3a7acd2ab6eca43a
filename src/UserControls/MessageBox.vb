Namespace UserControls

    ''' <summary>The message of a request, shown in the master page's label uxMessageBox.</summary>
    Public Class MessageBox

        Public Enum eMessageType
            [Error]
            Information
        End Enum

        ''' <summary>
        ''' Encodes the text as HTML before it enters the label. The CSS class is msgbox plus the
        ''' type name, for example "msgbox Error" by default.
        ''' </summary>
        Public Shared Sub Show(message As String, Optional messageType As eMessageType = eMessageType.Error)
            Dim box As Label = Current()
            box.Text = HttpUtility.HtmlEncode(message)
            box.CssClass = "msgbox " & messageType.ToString()
            box.Visible = True
        End Sub

        ''' <summary>
        ''' Hides the label but leaves its old text in place.
        ''' </summary>
        Public Shared Sub DisplayNone()
            Current().Visible = False
        End Sub

        ''' <summary>
        ''' The current handler must be a Page with a master page that holds uxMessageBox; otherwise
        ''' the cast or the lookup fails.
        ''' </summary>
        Private Shared Function Current() As Label
            Return CType(CType(HttpContext.Current.Handler, Page).Master.FindControl("uxMessageBox"), Label)
        End Function

    End Class

End Namespace
