using System;
using System.Data.SQLite;
using System.IO;
using System.Threading;
using System.Web.Http;
using System.Web.Http.Controllers;
using Microsoft.Owin.Hosting;
using Owin;

namespace AlneDex
{
    /// <summary>
    /// OWIN start of the service: Web API with its attribute routes, run through the project's
    /// StaThreadEnabledHttpActionInvoker.
    /// </summary>
    public class Startup
    {
        public void Configuration(IAppBuilder app)
        {
            var config = new HttpConfiguration();
            WebApiConfig.Register(config);
            app.UseWebApi(config);
        }
    }

    public static class WebApiConfig
    {
        public static void Register(HttpConfiguration config)
        {
            config.MapHttpAttributeRoutes();
            config.Services.Replace(typeof(IHttpActionInvoker), new StaThreadEnabledHttpActionInvoker());
        }
    }

    public static class Program
    {
        /// <summary>
        /// Self-hosts the service on the URL given on the command line. A missing printer database
        /// (PrinterController's MMRestDB) is first created from the shipped MMRestDB.sql.
        /// </summary>
        public static void Main(string[] args)
        {
            string db = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxviLor", "IxviLorWebApp", "MMRestDB");
            if (!File.Exists(db))
            {
                Directory.CreateDirectory(Path.GetDirectoryName(db));
                using (var connection = new SQLiteConnection("DataSource=" + db + ";Version=3;"))
                    new SQLiteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MMRestDB.sql")), connection.OpenAndReturn()).ExecuteNonQuery();
            }
            string url = args.Length > 0 ? args[0] : "http://localhost:5000/";
            using (WebApp.Start<Startup>(url))
            {
                Console.WriteLine("AlneDex listening on " + url);
                Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
