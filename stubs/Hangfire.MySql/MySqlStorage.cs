// Stand-in for Hangfire's MySQL storage (Hangfire.MySql.MySqlStorage): checks the MySQL database it is given, then keeps the jobs in Hangfire.InMemory.
using System.Collections.Generic;
using Hangfire.InMemory;
using Hangfire.Logging;
using Hangfire.Server;
using Hangfire.States;
using Hangfire.Storage;
using MySql.Data.MySqlClient;

namespace Hangfire.MySql
{
    public class MySqlStorageOptions
    {
        public string TablesPrefix { get; set; } = string.Empty;
    }

    public class MySqlStorage : JobStorage
    {
        /// <summary>
        /// Jobs stay in this process's memory and are lost when it exits. MySQL is opened only
        /// once, in the constructor, and the options (TablesPrefix included) are ignored, unlike
        /// the real storage, which keeps jobs in prefixed MySQL tables.
        /// </summary>
        private readonly InMemoryStorage _armazenamento = new InMemoryStorage();
        private readonly string _banco;

        public MySqlStorage(string connectionString, MySqlStorageOptions options)
        {
            // Like the real storage, a database that cannot be reached fails here, at configuration.
            using (var conexao = new MySqlConnection(connectionString))
            {
                conexao.Open();
                _banco = conexao.DataSource + "/" + conexao.Database;
            }
        }

        public override IStorageConnection GetConnection() => _armazenamento.GetConnection();
        public override IStorageConnection GetReadOnlyConnection() => _armazenamento.GetReadOnlyConnection();
        public override IMonitoringApi GetMonitoringApi() => _armazenamento.GetMonitoringApi();
        public override bool LinearizableReads => _armazenamento.LinearizableReads;
        public override bool HasFeature(string featureId) => _armazenamento.HasFeature(featureId);
#pragma warning disable CS0618
        public override IEnumerable<IServerComponent> GetComponents() => _armazenamento.GetComponents();
#pragma warning restore CS0618
        public override IEnumerable<IBackgroundProcess> GetServerRequiredProcesses() => _armazenamento.GetServerRequiredProcesses();
        public override IEnumerable<IBackgroundProcess> GetStorageWideProcesses() => _armazenamento.GetStorageWideProcesses();
        public override IEnumerable<IStateHandler> GetStateHandlers() => _armazenamento.GetStateHandlers();
        public override void WriteOptionsToLog(ILog logger) => _armazenamento.WriteOptionsToLog(logger);
        public override string ToString() => "MySQL " + _banco;
    }
}
