namespace Dial
{
    public partial class _Default
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.WebControls.DropDownList DropDownListLine;

        protected global::System.Web.UI.WebControls.TextBox TextBoxNumber;

        protected global::System.Web.UI.WebControls.Button ButtonDial;

        protected global::System.Web.UI.WebControls.Button ButtonHangup;

        protected global::System.Web.UI.WebControls.Label LabelError;
    }
}
