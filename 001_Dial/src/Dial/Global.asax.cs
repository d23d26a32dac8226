/*
 * Initializes the TAPI library once when the web application starts, and shuts it down when the
 * application ends.
 */
using System;
using Traysoft.AddTapi;

namespace Dial
{
    public class Global : System.Web.HttpApplication
    {
     	protected void Application_Start(object sender, EventArgs e)
        {
		    TapiApp.UseSynchronizationContext = false;
		    TapiApp.Initialize("Dial Sample");
        }

        protected void Application_End(object sender, EventArgs e)
        {
		    TapiApp.Shutdown();
        }
    }
}
