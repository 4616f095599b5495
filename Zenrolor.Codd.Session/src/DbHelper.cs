/*
 * Wraps a DbSession's one command and connection so callers can set the command text and type, add
 * parameters, and run the command as a non-query, a scalar, a reader, a DataSet or a DataTable.
 * Each run opens the connection and executes. AutoCloseConnection then clears the parameters and
 * closes the session, unless OpenConnection(true) set closeByHandle or a transaction is active.
 * Closing goes through DbSession.Close, which drops the command, so command text and parameters
 * must be set again before the next call. Transactions run as BeginTransaction, then the commands,
 * then CommitTransaction or RollbackTransaction, which releases the connection.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using ICSharpCode.Core;

namespace Zenrolor.Codd.Session
{
    /// <summary>
    /// 数据库操作类。
    /// </summary>
    public class DbHelper
    {
        #region 声明成员变量

        /// <summary>
        /// When true, AutoCloseConnection leaves the connection open after each call, and the
        /// caller must call CloseConnection, which sets it back to false. The parameterless
        /// overload keeps it as it is.
        /// </summary>
        bool closeByHandle;

        /// <summary>
        /// 数据库操作连接池
        /// </summary>
        DbSession dbSession;

        /// <summary>
        /// 数据库事务操作对象
        /// </summary>
        DbTransaction transaction;
        #endregion

        #region 定义公开属性

        /// <summary>
        /// 构造函数.
        /// </summary>
        /// <param name="dbSession">数据库会话对象。</param>
        public DbHelper(DbSession dbSession)
        {
            // A session from DbSessionFactory is shared by every caller with the same connection
            // string, so helpers built on it share one command.
            this.dbSession = dbSession;
        }

        /// <summary>
        /// 数据库会话对象。
        /// </summary>
        public DbSession DbSession
        {
            get
            {
                return dbSession;
            }
        }

        /// <summary>
        /// 设置/获取数据库命令类型.
        /// </summary>
        public CommandType CommandType
        {
            set
            {
                // Goes straight to the session's command. After an auto-close the command is
                // rebuilt as CommandType.Text, so any other type must be set again.
                dbSession.Command.CommandType = value;
            }

            get
            {
                return dbSession.Command.CommandType;
            }
        }
        /// <summary>
        /// 设置数据库命令文本.
        /// </summary>
        public string CommandText
        {
            set
            {
                // Stored only on the current command, so a call that auto-closes drops this text
                // before the next call.
                dbSession.Command.CommandText = value;
            }

            get
            {
                return dbSession.Command.CommandText;
            }
        }

        #endregion

        #region 定义公开的方法

        /// <summary>
        /// 根据对象类型转换为数据库类型.
        /// </summary>
        /// <param name="o">指定对象.</param>
        /// <returns>转换结果.</returns>
        DbType ToDbType(object o)
        {
            // Maps the CLR type name to the DbType member of the same name. For example, an int
            // gives "Int32" and so DbType.Int32, while a byte[] gives "Byte[]", Enum.Parse throws,
            // and the result stays DbType.Object. CreateParameter ensures that o is not null.
            Type valueType = o.GetType();
            DbType dbType = DbType.Object;
            try
            {
                dbType = (DbType)Enum.Parse(typeof(DbType), valueType.Name);
            }
            catch { }
            return dbType;
        }
        /// <summary>
        /// 清空命令对象的参数列表.
        /// </summary>
        public void ClearParameter()
        {
            // AutoCloseConnection runs this after every execution, so parameters must be added
            // again before each call.
            dbSession.Command.Parameters.Clear();

        }

        /// <summary>
        /// (常用) 使用名称和值创建参数对象.
        /// </summary>
        /// <param name="key">参数名.</param>
        /// <param name="value">参数值.</param>
        /// <returns>参数对象.</returns>
        public DbParameter CreateParameter(string key, object value)
        {
            DbParameter para = dbSession.ProviderFactory.CreateParameter();
            para.ParameterName = key;
            // Null and DBNull both become DBNull.Value with no DbType set. Any other value gets a
            // DbType inferred by ToDbType.
            if (value == null || value==System.DBNull.Value)
            {
                para.Value = DBNull.Value;
            }
            else
            {
                para.DbType = ToDbType(value);
                para.Value = value;
            }
            return para;
        }
        /// <summary>
        /// (常用) 使用名称和值创建参数对象,用于output参数.
        /// </summary>
        /// <param name="key">参数名.</param>
        /// <returns>参数对象.</returns>
        public DbParameter CreateParameter(string key)
        {
            // No value, type or direction is set, so the caller sets Direction and a type before
            // adding it as an output parameter.
            DbParameter para = dbSession.ProviderFactory.CreateParameter();
            para.ParameterName = key;

            return para;
        }
        /// <summary>
        /// 根据参数名和参数值填空参数列表.
        /// </summary>
        /// <param name="key">参数名.</param>
        /// <param name="value">参数值.</param>
        public void AddParameter(string key, object value)
        {

            dbSession.Command.Parameters.Add(CreateParameter(key, value));
        }
        public void AddParameter(DbParameter para)
        {
            dbSession.Command.Parameters.Add(para);
        }
        /// <summary>
        /// 打开数据连接.
        /// </summary>
        /// <param name="closeByHandle"> true由程序自己关闭  false自动关闭(默认)</param>
        public void OpenConnection(bool closeByHandle)
        {
            // The flag is stored even if opening fails. The failure is logged and not rethrown, so
            // it shows up only when the command runs on the closed connection.
            this.closeByHandle = closeByHandle;
            try
            {
                // An open connection is reused, which lets commands inside a transaction, or after
                // OpenConnection(true), share one connection.
                if (dbSession.Connection.State != ConnectionState.Open)
                {
                    dbSession.Connection.Open();
                }
            }
            catch (Exception e)
            {
                LoggingService.Error("打开数据连接失败!");
                LoggingService.Error(e.Message);
                LoggingService.Error(e.StackTrace);
            }
        }
        /// <summary>
        /// 重载打开数据连接
        /// </summary>
        public void OpenConnection()
        {
            // Passes the current flag, so an earlier OpenConnection(true) keeps the connection
            // held open across the execute methods.
            OpenConnection(closeByHandle);
        }
        /// <summary>
        /// 关闭数据连接.
        /// </summary>
        public void CloseConnection()
        {

            // Reset first so that later calls auto-close again. dbSession.Close also nulls the
            // session's connection and command, so the next access builds new ones. Errors while
            // closing are swallowed.
            closeByHandle = false;
            try
            {
                dbSession.Connection.Close();
                dbSession.Connection.Dispose();
                dbSession.Command.Dispose();
                dbSession.Close();

            }
            catch { }
        }
        /// <summary>
        /// 关闭数据连接池
        /// </summary>
        void AutoCloseConnection()
        {

            // Parameters are cleared in every case, even when the connection stays open.
            ClearParameter();
            //如果是用户自己以来，就不用自己调用，让用户自己手动关闭连接
            if (closeByHandle)
            {
                return;
            }
            //事务连接，也放过
            if (transaction != null)
            {
                return;
            }
            // Checked apart from the field because the shared command can carry a transaction that
            // this helper did not begin.
            if (this.dbSession.Command.Transaction != null)
            {
                return;
            }
            //总算没有用户管理了，自己关闭吧。
            CloseConnection();
        }
        /// <summary>
        /// 执行无结果集操作.
        /// </summary>
        public void ExecuteNonQuery()
        {
            try
            {
                OpenConnection();
                dbSession.Command.ExecuteNonQuery();
            }
            finally
            {

                // Runs whether or not the command throws, so a failed statement still releases the
                // connection when nothing holds it open.
                AutoCloseConnection();
            }
        }
        /// <summary>
        /// 执行并转换为数据集对象
        /// </summary>
        public object ToDataSet()
        {
            try
            {
                OpenConnection();
                DataSet ds = new DataSet();
                // The adapter runs the session's own command, so the current text, type,
                // parameters and transaction all apply.
                DbDataAdapter adapter = dbSession.ProviderFactory.CreateDataAdapter();
                adapter.SelectCommand = dbSession.Command;
                adapter.Fill(ds);
                return ds;
            }
            finally
            {
                //finally 是始终要执行的，我关闭
                AutoCloseConnection();
            }
        }
        /// <summary>
        /// 执行并转换为数据表.
        /// </summary>
        public DataTable ToDataTable()
        {

            try
            {
                // ToDbDataReader opens again, which does nothing because the state is already
                // Open.
                OpenConnection();
                DataTable dt = new DataTable();
                // On success ToDbDataReader only clears parameters and leaves the connection open,
                // so the reader stays readable until Load has consumed it.
                DbDataReader read = this.ToDbDataReader();
                // A null reader means ExecuteReader failed and was logged. The failure is thrown,
                // so it does not look like a query with no rows.
                if(read == null)
                    throw new DataException("获取DataReader失败!");

                dt.Load(read, LoadOption.Upsert);
                return dt;
            }
            finally
            {
                AutoCloseConnection();
            }
        }
        /// <summary>
        /// 返回查询的第一行第一列的值.
        /// </summary>
        public object ToScalar()
        {

            try
            {
                OpenConnection();
                // The value is read before the finally block closes the connection.
                return dbSession.Command.ExecuteScalar();
            }
            finally
            {

                AutoCloseConnection();
            }
        }
        /// <summary>
        /// 返回一个只读只进DataReader.
        /// </summary>
        public DbDataReader ToDbDataReader()
        {
            try
            {
                OpenConnection();
                // On success nothing closes the connection, so the caller must close the reader
                // and then call CloseConnection.
                return dbSession.Command.ExecuteReader();
            }
            catch (Exception ex)
            {
                LoggingService.Error("获取DataReader失败!");
                LoggingService.Error(ex.Message);
                LoggingService.Error(ex.StackTrace);

                // On failure the connection is released as in the other methods, and null is
                // returned instead of an exception.
                AutoCloseConnection();
                return null;
            }
            finally
            {
                //DataReader里将不包含任何参数，参数不用在使用了吧
                ClearParameter();
                //需要用户自己进行释放，Close

            }
        }


        /// <summary>
        /// 开启事务.
        /// </summary>
        public DbTransaction BeginTransaction()
        {

            try
            {
                OpenConnection();
                // A second BeginTransaction before a commit or rollback returns the existing
                // transaction instead of starting a new one.
                if (transaction == null)
                {
                    transaction = dbSession.Connection.BeginTransaction();
                }
                dbSession.Command.Transaction = transaction;
                return transaction;
            }
            finally
            {
                // On success the field is set, so this only clears parameters and keeps the
                // connection open for the commands that follow.
                AutoCloseConnection();
            }
        }

        /// <summary>
        /// 回滚事务.
        /// </summary>
        public void RollbackTransaction()
        {

            try
            {
                if (transaction != null)
                {
                    transaction.Rollback();
                }
            }
            finally
            {
                // Cleared even when Rollback throws, so AutoCloseConnection no longer sees a
                // transaction and closes the connection.
                transaction = null;
                dbSession.Command.Transaction = null;
                AutoCloseConnection();

            }
        }
        /// <summary>
        /// 提交事务.
        /// </summary>
        public void CommitTransaction()
        {

            try
            {

                if (transaction != null)
                {
                    transaction.Commit();
                }
            }
            finally
            {
                // As in RollbackTransaction, clearing both references before the auto-close is
                // what lets the connection close after a commit.
                transaction = null;
                dbSession.Command.Transaction = null;
                AutoCloseConnection();

            }
        }
        #endregion
    }
}
