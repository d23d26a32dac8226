/*
 * Lets a user choose a telephony line, then dial a number on it or hang up a call on it. The
 * dropdown is filled from TapiApp.Lines on the first request only. Both button handlers look the
 * selected line up again by its name. Missing input and TapiException messages are shown in the
 * error label, which each handler clears first.
 */
using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using Traysoft.AddTapi;

namespace Dial
{
    public partial class _Default : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // Postbacks reuse the items the page already holds, so filling the list again would
            // duplicate every line name.
            if (!this.IsPostBack)
                FillLinesDropDown();
        }

        protected void ButtonDial_Click(object sender, EventArgs e)
        {
            LabelError.Text = null;
            try
            {
                // With no selected item the lookup gets null, and it returns null unless some
                // line's name is null.
                TapiLine line = GetLineByName(DropDownListLine.SelectedItem == null ? null : DropDownListLine.SelectedItem.Text);
                if (line == null)
                {
                    LabelError.Text = "Please select a line for outgoing call";
                    return;
                }

                // The line is opened only when needed, so dialing again on an open line does not
                // reopen it.
                if (!line.IsOpen)
                    line.Open(false, null, TapiMediaMode.InteractiveVoice);

                string number = TextBoxNumber.Text.Trim();
                if (string.IsNullOrEmpty(number))
                {
                    LabelError.Text = "Please enter a number to dial";
                    return;
                }

                line.Dial(number, false, TapiMediaMode.InteractiveVoice);
            }
            catch (TapiException ex)
            {
                LabelError.Text = ex.Message;
            }
        }

        protected void ButtonHangup_Click(object sender, EventArgs e)
        {
            LabelError.Text = null;
            try
            {
                TapiLine line = GetLineByName(DropDownListLine.SelectedItem == null ? null : DropDownListLine.SelectedItem.Text);
                if (line == null)
                {
                    LabelError.Text = "Please select a line";
                    return;
                }

                TapiCall call = null;
                // If several calls are neither disconnected nor idle, the last one listed wins.
                foreach (TapiCall c in line.Calls)

                    if (c.State != TapiCallState.Disconnected && c.State != TapiCallState.Idle)
                        call = c;

                if (call != null)
                    call.Disconnect();
                else
                {
                    LabelError.Text = "No active calls on line " + line.Name;
                    return;
                }
            }
            catch (TapiException ex)
            {
                LabelError.Text = ex.Message;
            }
        }

        private void FillLinesDropDown()
        {
            foreach (TapiLine line in TapiApp.Lines)
                DropDownListLine.Items.Add(line.Name);
        }

        /// <summary>
        /// The match is exact and case-sensitive; with duplicate names, the first line in
        /// TapiApp.Lines is returned.
        /// </summary>
        private TapiLine GetLineByName(string name)
        {
            foreach (TapiLine line in TapiApp.Lines)
                if (line.Name == name)
                    return line;

            return null;
        }
    }
}
