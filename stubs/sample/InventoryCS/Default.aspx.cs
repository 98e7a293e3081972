using System;

namespace InventoryCS
{
    // The start page: shows the stock total.
    public partial class _Default : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            Total.Text = "0";
        }
    }
}
