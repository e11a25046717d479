// A stand-in for ASP.NET's SQL personalization and membership providers (aspnet_regsql schema and
// stored procedures, which Mono does not ship): the same private connection-string fields the
// site sets by reflection (_connectionString, _sqlConnectionString), plain tables made on first
// use, parameterised SQL through SqlClient.
using System.Collections.Specialized;
using System.Configuration;
using System.Configuration.Provider;
using System.Data.SqlClient;
using System.Security.Cryptography;
using System.Text;
using System.Web.Configuration;
using System.Web.Security;

namespace System.Web.UI.WebControls.WebParts
{
    /// <summary>
    /// ASP.NET's PersonalizationProvider declares the blob-based members (LoadPersonalizationBlobs,
    /// SavePersonalizationBlob, ResetState, FindState and others); this stub has only LoadState and
    /// SaveState.
    /// </summary>
    public abstract class PersonalizationProvider : ProviderBase
    {
        public abstract string LoadState(string path, string userName);
        public abstract void SaveState(string path, string userName, string state);
    }

    public sealed class SqlPersonalizationProvider : PersonalizationProvider
    {
        private string _connectionString;
        /// <summary>
        /// The real SqlPersonalizationProvider has a parameterless constructor and gets its
        /// connection string from Initialize.
        /// </summary>
        public SqlPersonalizationProvider(string connectionString) { _connectionString = connectionString; }

        public override string LoadState(string path, string userName)
        {
            return (string)SqlStore.Scalar(_connectionString, SqlStore.PersTable, "SELECT State FROM WebPartsPersonalization WHERE Path = @p AND UserName = @u", "@p", path, "@u", userName);
        }

        public override void SaveState(string path, string userName, string state)
        {
            SqlStore.Scalar(_connectionString, SqlStore.PersTable, "DELETE FROM WebPartsPersonalization WHERE Path = @p AND UserName = @u", "@p", path, "@u", userName);
            SqlStore.Scalar(_connectionString, SqlStore.PersTable, "INSERT INTO WebPartsPersonalization (Path, UserName, State) VALUES (@p, @u, @s)", "@p", path, "@u", userName, "@s", state);
        }
    }

    public static class PersonalizationAdministration
    {
        static PersonalizationProvider mProvider;
        /// <summary>Starts on the connection string named by webParts/personalization in web.config.</summary>
        public static PersonalizationProvider Provider
        {
            get
            {
                if (mProvider == null)
                {
                    // The connection string name comes from the appSettings key
                    // PersonalizationConnectionStringName, falling back to LocalSqlServer, rather
                    // than from the personalization section.
                    var cs = ConfigurationManager.ConnectionStrings[WebConfigurationManager.AppSettings["PersonalizationConnectionStringName"] ?? "LocalSqlServer"];
                    mProvider = new SqlPersonalizationProvider(cs == null ? null : cs.ConnectionString);
                }
                return mProvider;
            }
        }
    }

    static class SqlStore
    {
        internal const string PersTable = "CREATE TABLE WebPartsPersonalization (Path nvarchar(256), UserName nvarchar(256), State ntext)";
        internal const string UserTable = "CREATE TABLE WebMembershipUsers (UserName nvarchar(256), Password nvarchar(128), Email nvarchar(256), PasswordQuestion nvarchar(256), PasswordAnswer nvarchar(128), IsApproved bit, CreationDate datetime)";

        internal static SqlConnection Open(string connStr, string create)
        {
            var c = new SqlConnection(connStr);
            c.Open();
            string table = create.Split(' ')[2];
            using (var q = new SqlCommand("SELECT OBJECT_ID('" + table + "')", c))
            {
                var id = q.ExecuteScalar();
                if (id == null || id is DBNull)
                    using (var mk = new SqlCommand(create, c)) mk.ExecuteNonQuery();
            }
            return c;
        }

        internal static object Scalar(string connStr, string create, string sql, params object[] args)
        {
            using (var c = Open(connStr, create))
            using (var q = Command(c, sql, args))
            {
                var r = q.ExecuteScalar();
                return r is DBNull ? null : r;
            }
        }

        internal static SqlCommand Command(SqlConnection c, string sql, object[] args)
        {
            var q = new SqlCommand(sql, c);
            for (int i = 0; i + 1 < args.Length; i += 2) q.Parameters.AddWithValue((string)args[i], args[i + 1] ?? DBNull.Value);
            return q;
        }
    }
}

namespace System.Web.Security
{
    using System.Web.UI.WebControls.WebParts;

    /// <summary>Users in table WebMembershipUsers of the configuration database, passwords stored as SHA-256 hashes.</summary>
    public sealed class SqlMembershipStandIn : MembershipProvider
    {
        private string _sqlConnectionString;
        string mAppName = "/";
        int mMinLength = 1;

        public override void Initialize(string name, NameValueCollection config)
        {
            base.Initialize(name, config);
            var cs = ConfigurationManager.ConnectionStrings[config["connectionStringName"] ?? "LocalSqlServer"];
            if (cs != null) _sqlConnectionString = cs.ConnectionString;
            if (config["applicationName"] != null) mAppName = config["applicationName"];
            if (config["minRequiredPasswordLength"] != null) mMinLength = int.Parse(config["minRequiredPasswordLength"]);
        }

        static string Hash(string s)
        {
            using (var h = SHA256.Create()) return Convert.ToBase64String(h.ComputeHash(Encoding.UTF8.GetBytes(s ?? "")));
        }

        MembershipUser ToUser(Data.IDataRecord r)
        {
            var created = r.IsDBNull(3) ? DateTime.MinValue : r.GetDateTime(3);
            // The user name is passed as the provider user key, where SqlMembershipProvider uses a
            // Guid.
            return new MembershipUser(Name, r.GetString(0), r.GetString(0), r.IsDBNull(1) ? "" : r.GetString(1), r.IsDBNull(2) ? "" : r.GetString(2), "",
                Convert.ToBoolean(r.GetValue(4)), false, created, created, created, created, DateTime.MinValue);
        }

        MembershipUserCollection Query(string where, params object[] args)
        {
            var list = new MembershipUserCollection();
            using (var c = SqlStore.Open(_sqlConnectionString, SqlStore.UserTable))
            using (var q = SqlStore.Command(c, "SELECT UserName, Email, PasswordQuestion, CreationDate, IsApproved FROM WebMembershipUsers" + where + " ORDER BY UserName", args))
            using (var r = q.ExecuteReader())
                while (r.Read()) list.Add(ToUser(r));
            return list;
        }

        object Scalar(string sql, params object[] args) { return SqlStore.Scalar(_sqlConnectionString, SqlStore.UserTable, sql, args); }

        public override MembershipUser CreateUser(string username, string password, string email, string passwordQuestion, string passwordAnswer, bool isApproved, object providerUserKey, out MembershipCreateStatus status)
        {
            if (string.IsNullOrEmpty(username)) { status = MembershipCreateStatus.InvalidUserName; return null; }
            if (password == null || password.Length < mMinLength) { status = MembershipCreateStatus.InvalidPassword; return null; }
            if (GetUser(username, false) != null) { status = MembershipCreateStatus.DuplicateUserName; return null; }
            Scalar("INSERT INTO WebMembershipUsers (UserName, Password, Email, PasswordQuestion, PasswordAnswer, IsApproved, CreationDate) VALUES (@n, @p, @e, @q, @a, @ok, @d)",
                "@n", username, "@p", Hash(password), "@e", email, "@q", passwordQuestion, "@a", Hash(passwordAnswer), "@ok", isApproved, "@d", DateTime.Now);
            status = MembershipCreateStatus.Success;
            return GetUser(username, false);
        }

        public override MembershipUserCollection GetAllUsers(int pageIndex, int pageSize, out int totalRecords)
        {
            // pageIndex and pageSize are ignored and every user is returned, unlike
            // SqlMembershipProvider, which returns one page.
            var all = Query("");
            totalRecords = all.Count;
            return all;
        }

        public override MembershipUser GetUser(string username, bool userIsOnline)
        {
            foreach (MembershipUser u in Query(" WHERE UserName = @n", "@n", username)) return u;
            return null;
        }

        public override bool ValidateUser(string username, string password)
        {
            return Convert.ToInt32(Scalar("SELECT COUNT(*) FROM WebMembershipUsers WHERE UserName = @n AND Password = @p AND IsApproved = 1", "@n", username, "@p", Hash(password))) > 0;
        }

        public override bool ChangePassword(string username, string oldPassword, string newPassword)
        {
            if (!ValidateUser(username, oldPassword) || newPassword == null || newPassword.Length < mMinLength) return false;
            Scalar("UPDATE WebMembershipUsers SET Password = @p WHERE UserName = @n", "@p", Hash(newPassword), "@n", username);
            return true;
        }

        public override bool DeleteUser(string username, bool deleteAllRelatedData)
        {
            // deleteAllRelatedData is ignored; only the membership row is removed.
            var had = GetUser(username, false) != null;
            Scalar("DELETE FROM WebMembershipUsers WHERE UserName = @n", "@n", username);
            return had;
        }

        public override string ApplicationName { get { return mAppName; } set { mAppName = value; } }
        public override bool EnablePasswordReset { get { return false; } }
        public override bool EnablePasswordRetrieval { get { return false; } }
        /// <summary>
        /// No lockout ever happens, where SqlMembershipProvider locks a user after a configured
        /// number of failures.
        /// </summary>
        public override int MaxInvalidPasswordAttempts { get { return int.MaxValue; } }
        public override int MinRequiredNonAlphanumericCharacters { get { return 0; } }
        public override int MinRequiredPasswordLength { get { return mMinLength; } }
        public override int PasswordAttemptWindow { get { return 0; } }
        public override MembershipPasswordFormat PasswordFormat { get { return MembershipPasswordFormat.Hashed; } }
        public override string PasswordStrengthRegularExpression { get { return ""; } }
        public override bool RequiresQuestionAndAnswer { get { return false; } }
        public override bool RequiresUniqueEmail { get { return false; } }

        public override bool ChangePasswordQuestionAndAnswer(string username, string password, string newPasswordQuestion, string newPasswordAnswer) { throw new NotSupportedException(); }
        public override MembershipUserCollection FindUsersByEmail(string emailToMatch, int pageIndex, int pageSize, out int totalRecords) { throw new NotSupportedException(); }
        public override MembershipUserCollection FindUsersByName(string usernameToMatch, int pageIndex, int pageSize, out int totalRecords) { throw new NotSupportedException(); }
        public override int GetNumberOfUsersOnline() { throw new NotSupportedException(); }
        public override string GetPassword(string username, string answer) { throw new NotSupportedException(); }
        public override MembershipUser GetUser(object providerUserKey, bool userIsOnline) { return GetUser(Convert.ToString(providerUserKey), userIsOnline); }
        public override string GetUserNameByEmail(string email) { throw new NotSupportedException(); }
        public override string ResetPassword(string username, string answer) { throw new NotSupportedException(); }
        public override bool UnlockUser(string userName) { throw new NotSupportedException(); }
        public override void UpdateUser(MembershipUser user) { throw new NotSupportedException(); }
    }
}
