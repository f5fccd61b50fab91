Partial Public Class ReportPrepaid_PrepaidReportHistory

    '''<summary>
    '''Head1 control.
    '''</summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''lblHeader control.
    '''</summary>
    Protected WithEvents lblHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblMemberGroup control.
    '''</summary>
    Protected WithEvents lblMemberGroup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cboMemberGroup control.
    '''</summary>
    Protected WithEvents cboMemberGroup As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblMemberCode control.
    '''</summary>
    Protected WithEvents lblMemberCode As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtMemberCode control.
    '''</summary>
    Protected WithEvents txtMemberCode As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblPrepaidCardNo control.
    '''</summary>
    Protected WithEvents lblPrepaidCardNo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPrepaidCardNo control.
    '''</summary>
    Protected WithEvents txtPrepaidCardNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblOrderBy control.
    '''</summary>
    Protected WithEvents lblOrderBy As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cboOrderBy control.
    '''</summary>
    Protected WithEvents cboOrderBy As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblStartDate control.
    '''</summary>
    Protected WithEvents lblStartDate As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cboRangeStartDay control.
    '''</summary>
    Protected WithEvents cboRangeStartDay As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cboRangeStartMonth control.
    '''</summary>
    Protected WithEvents cboRangeStartMonth As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cboRangeStartYear control.
    '''</summary>
    Protected WithEvents cboRangeStartYear As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblEndDate control.
    '''</summary>
    Protected WithEvents lblEndDate As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cboRangeEndDay control.
    '''</summary>
    Protected WithEvents cboRangeEndDay As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cboRangeEndMonth control.
    '''</summary>
    Protected WithEvents cboRangeEndMonth As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cboRangeEndYear control.
    '''</summary>
    Protected WithEvents cboRangeEndYear As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''optShowResultOnlyRow control.
    '''</summary>
    Protected WithEvents optShowResultOnlyRow As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''txtShowRow control.
    '''</summary>
    Protected WithEvents txtShowRow As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''optShowResultAll control.
    '''</summary>
    Protected WithEvents optShowResultAll As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''chkDisplayCurrentAmountRange control.
    '''</summary>
    Protected WithEvents chkDisplayCurrentAmountRange As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtPrepaidAmountFrom control.
    '''</summary>
    Protected WithEvents txtPrepaidAmountFrom As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblCurrentAmountRangeTo control.
    '''</summary>
    Protected WithEvents lblCurrentAmountRangeTo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPrepaidAmountTo control.
    '''</summary>
    Protected WithEvents txtPrepaidAmountTo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkDisplayZeroCurrentAmount control.
    '''</summary>
    Protected WithEvents chkDisplayZeroCurrentAmount As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''optDisplayAsPrice control.
    '''</summary>
    Protected WithEvents optDisplayAsPrice As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''optDisplayAsNumberTime control.
    '''</summary>
    Protected WithEvents optDisplayAsNumberTime As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''cmdDisplayReport control.
    '''</summary>
    Protected WithEvents cmdDisplayReport As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''tbCondition control.
    '''</summary>
    Protected WithEvents tbCondition As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''HeaderResult control.
    '''</summary>
    Protected WithEvents HeaderResult As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''CreateReportDate control.
    '''</summary>
    Protected WithEvents CreateReportDate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''cmdExportData control.
    '''</summary>
    Protected WithEvents cmdExportData As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ResultData control.
    '''</summary>
    Protected WithEvents ResultData As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''showPage control.
    '''</summary>
    Protected WithEvents showPage As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''errorMsg control.
    '''</summary>
    Protected WithEvents errorMsg As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.GlobalParam
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.GlobalParam)
        End Get
    End Property
End Class
