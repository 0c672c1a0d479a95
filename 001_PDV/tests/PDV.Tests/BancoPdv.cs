using System.IO;
using DbUp;
using Xunit;

// The tests share one MariaDB schema and open forms: they run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace PDV.Tests
{
    /// <summary>
    /// Schema pdv from the PDV's embedded script and its DbUp scripts, as the start makes it.
    /// </summary>
    public class BancoPdv
    {
        public BancoPdv()
        {
            AppInfo.Local = "127.0.0.1";
            Util.CriarEstruturaDB(AppInfo.Local);
            var resultado = DeployChanges.To.MySqlDatabase(Util.GetConnectionString(AppInfo.Local, "instvendas"))
                .WithScriptsEmbeddedInAssembly(typeof(Util).Assembly, f => Path.GetExtension(f) == ".sql" && !f.Contains("Init.sql"))
                .Build().PerformUpgrade();
            Assert.True(resultado.Successful, resultado.Error?.Message);
        }
    }
}
