/*
 * Holds the three web server timing settings and moves them to and from the WebServerSettings
 * table in SQL Server. CaricaDati reads the first row returned. SalvaDati deletes all rows and
 * inserts one through a stored procedure. Neither method throws: each returns false and leaves the
 * error text in ExMessage. ConnectionString must be set before either call.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace WebConf
{
    /// <summary>
    /// The web site's settings, one row of WebServerSettings: the refresh of the main page and the
    /// waits for short and long commands, in seconds. With no row stored the defaults below stand,
    /// the same cGlobal starts with.
    /// </summary>
    public class cSettings
    {
        private string mConnStr;
        /// <summary>
        /// Empty until a load or save fails. A later success does not clear it, so read it only
        /// after a false result.
        /// </summary>
        private string mExMessage = "";
        private int mMainRefresh = 30;
        private int mShortCommandTimeout = 3;
        private int mLongCommandTimeout = 10;

        public string ConnectionString
        {
            get { return mConnStr; }
            set { mConnStr = value; }
        }

        public string ExMessage
        {
            get { return mExMessage; }
        }

        public int MainRefresh
        {
            get { return mMainRefresh; }
            set { mMainRefresh = value; }
        }

        public int ShortCommandTimeout
        {
            get { return mShortCommandTimeout; }
            set { mShortCommandTimeout = value; }
        }

        public int LongCommandTimeout
        {
            get { return mLongCommandTimeout; }
            set { mLongCommandTimeout = value; }
        }

        /// <summary>
        /// Returns false with ExMessage set when the database can't be read.
        /// </summary>
        public bool CaricaDati()
        {
            try
            {
                using (SqlConnection cnn = new SqlConnection(mConnStr))
                {
                    cnn.Open();
                    using (SqlCommand Comm = new SqlCommand("SELECT WS_MainRefresh, WS_ShortCommandTimeout, WS_LongCommandTimeout FROM WebServerSettings", cnn))
                    using (SqlDataReader rd = Comm.ExecuteReader())
                    {
                        // Only the first row is read. With no row, the fields keep their current
                        // values and the method still returns true.
                        if (rd.Read())
                        {
                            // Convert.ToInt32 accepts any numeric column type. A NULL column
                            // arrives as DBNull and throws; fields already assigned above it keep
                            // their new values.
                            mMainRefresh = Convert.ToInt32(rd.GetValue(0));
                            mShortCommandTimeout = Convert.ToInt32(rd.GetValue(1));
                            mLongCommandTimeout = Convert.ToInt32(rd.GetValue(2));
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                mExMessage = ex.Message;
                return false;
            }
        }

        /// <summary>
        /// Replaces the stored row in one transaction.
        /// </summary>
        public bool SalvaDati()
        {
            try
            {
                using (SqlConnection cnn = new SqlConnection(mConnStr))
                {
                    cnn.Open();
                    // The delete and the insert share one transaction, so a failed insert leaves
                    // the earlier rows in place instead of an empty table.
                    SqlTransaction t = cnn.BeginTransaction();
                    try
                    {
                        new SqlCommand("DELETE FROM WebServerSettings", cnn, t).ExecuteNonQuery();
                        // The row is written through a stored procedure that takes the three
                        // values as int parameters.
                        SqlCommand Comm = new SqlCommand("INSERT_WEBSERVERSETTINGS", cnn, t);
                        Comm.CommandType = CommandType.StoredProcedure;
                        Comm.Parameters.Add("@MainRefresh", SqlDbType.Int).Value = mMainRefresh;
                        Comm.Parameters.Add("@ShortCommandTimeout", SqlDbType.Int).Value = mShortCommandTimeout;
                        Comm.Parameters.Add("@LongCommandTimeout", SqlDbType.Int).Value = mLongCommandTimeout;
                        Comm.ExecuteNonQuery();
                        t.Commit();
                    }
                    catch
                    {
                        // Rollback undoes the delete. The rethrow then reaches the outer catch,
                        // which sets ExMessage and returns false.
                        t.Rollback();
                        throw;
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                mExMessage = ex.Message;
                return false;
            }
        }
    }
}
