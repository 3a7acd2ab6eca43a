Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class usercontrols_tssipldatepicker_ascx
        Inherits Global.PELRAVIAControls_PELRAVIADatePicker

        ''' <summary>
        ''' Points the control at its markup path under the application root, which the page
        ''' framework uses to resolve paths relative to the control.
        ''' </summary>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/UserControls/PelraviaDatePicker.ascx"
        End Sub

        ''' <summary>
        ''' Creates the text box and stores it in uxDate before returning it, so that Text and Width
        ''' in the partial class reach this instance. The ID uxDate makes its posted name end in
        ''' $uxDate, as the tests post it.
        ''' </summary>
        Private Function BuildUxDate() As TextBox
            Dim dateBox As New TextBox()
            uxDate = dateBox
            dateBox.TemplateControl = Me
            dateBox.ID = "uxDate"
            Return dateBox
        End Function

        ''' <summary>
        ''' Runs the base initialisation first and then adds the text box as a parsed child, so it
        ''' exists before any later stage reads uxDate.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Dim parser As IParserAccessor = Me
            parser.AddParsedSubObject(BuildUxDate())
        End Sub

    End Class

End Namespace
