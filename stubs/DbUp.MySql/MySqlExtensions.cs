// Stand-in for DbUp's MySQL provider (MySqlExtensions.MySqlDatabase): runs scripts on MySQL/MariaDB through MySql.Data and journals them in `schemaversions`.
using System;
using System.Collections.Generic;
using DbUp.Builder;
using DbUp.Engine;
using DbUp.Engine.Output;
using DbUp.Engine.Transactions;
using DbUp.Support;
using MySql.Data.MySqlClient;

namespace DbUp
{
    public static class MySqlExtensions
    {
        public static UpgradeEngineBuilder MySqlDatabase(this SupportedDatabases supported, string connectionString)
        {
            var builder = new UpgradeEngineBuilder();
            var parser = new MySqlObjectParser();
            builder.Configure(c => c.ConnectionManager = new MySqlConnectionManager(connectionString));
            // The journal gets no schema, so its table is sought in the connection's current
            // database; DbUp's own MySQL provider takes the schema from the connection string's
            // Database entry.
            builder.Configure(c => c.Journal = new MySqlTableJournal(() => c.ConnectionManager, () => c.Log, parser, null, "schemaversions"));
            builder.Configure(c => c.ScriptExecutor = new MySqlScriptExecutor(() => c.ConnectionManager, parser, () => c.Log, null,
                () => c.VariablesEnabled, c.ScriptPreprocessors, () => c.Journal));
            return builder;
        }
    }

    class MySqlObjectParser : SqlObjectParser
    {
        public MySqlObjectParser() : base("`", "`") { }
    }

    class MySqlConnectionManager : DatabaseConnectionManager
    {
        public MySqlConnectionManager(string connectionString)
            : base(log => new MySqlConnection(connectionString)) { }

        // The server takes a script of several statements in one command.
        public override IEnumerable<string> SplitScriptIntoCommands(string scriptContents)
        {
            // This stub sends the whole script as one command, unlike DbUp's MySQL provider, which
            // splits a script into commands at its delimiters, DELIMITER lines included.
            return new[] { scriptContents };
        }
    }

    class MySqlScriptExecutor : ScriptExecutor
    {
        public MySqlScriptExecutor(Func<IConnectionManager> connectionManager, ISqlObjectParser parser, Func<IUpgradeLog> log,
            string schema, Func<bool> variablesEnabled, IEnumerable<IScriptPreprocessor> preprocessors, Func<IJournal> journal)
            : base(connectionManager, parser, log, schema, variablesEnabled, preprocessors, journal) { }

        protected override string GetVerifySchemaSql(string schema)
        {
            return "CREATE SCHEMA IF NOT EXISTS " + QuoteSqlObjectName(schema);
        }

        protected override void ExecuteCommandsWithinExceptionHandler(int index, SqlScript script, Action executeCallback)
        {
            try
            {
                executeCallback();
            }
            catch (MySqlException ex)
            {
                Log().LogError("MySql exception has occurred in script: '{0}'", script.Name);
                Log().LogError("Script block number: {0}; MySql error code: {1}; Message: {2}", index, ex.Number, ex.Message);
                throw;
            }
        }
    }

    class MySqlTableJournal : TableJournal
    {
        public MySqlTableJournal(Func<IConnectionManager> connectionManager, Func<IUpgradeLog> logger, ISqlObjectParser parser,
            string schema, string table)
            : base(connectionManager, logger, parser, schema, table) { }

        protected override string GetInsertJournalEntrySql(string scriptName, string applied)
        {
            return $"INSERT INTO {FqSchemaTableName} (ScriptName, Applied) VALUES ({scriptName}, {applied})";
        }

        protected override string GetJournalEntriesSql()
        {
            return $"SELECT ScriptName FROM {FqSchemaTableName} ORDER BY ScriptName";
        }

        protected override string CreateSchemaTableSql(string quotedPrimaryKeyName)
        {
            return $@"CREATE TABLE {FqSchemaTableName} (
  schemaversionsid INT NOT NULL AUTO_INCREMENT,
  ScriptName VARCHAR(255) NOT NULL,
  Applied DATETIME NOT NULL,
  PRIMARY KEY (schemaversionsid)
)";
        }

        protected override string DoesTableExistSql()
        {
            return string.IsNullOrEmpty(SchemaTableSchema)
                ? $"SELECT COUNT(*) FROM information_schema.tables WHERE table_schema = DATABASE() AND table_name = '{UnquotedSchemaTableName}'"
                : $"SELECT COUNT(*) FROM information_schema.tables WHERE table_schema = '{SchemaTableSchema}' AND table_name = '{UnquotedSchemaTableName}'";
        }
    }
}
