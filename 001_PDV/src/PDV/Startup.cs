/*
 * Configures the OWIN pipeline to serve the Hangfire dashboard at /painel.
 */
using Owin;
using Hangfire;

namespace PDV
{
    public class Startup
    {
        public void Configuration(IAppBuilder app)
        {
            app.UseHangfireDashboard("/painel");
        }
    }
}
