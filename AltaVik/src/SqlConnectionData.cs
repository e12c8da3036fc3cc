/*
 * Carries the wizard's result: the finished connection string and whether the database was created
 * during the wizard.
 */
namespace AltaVik
{
    public class SqlConnectionData
    {
        public string ConnectionString;
        public bool IsNewDatabase = false;

        public SqlConnectionData()
        {
        }

        public SqlConnectionData(string connectionString, bool isNewDatabase)
        {
            ConnectionString = connectionString;
            IsNewDatabase = isNewDatabase;
        }
    }
}
