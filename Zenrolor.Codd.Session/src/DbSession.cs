/*
 * Holds one lazily created connection, and one command bound to it, for a provider factory and a
 * connection string, and hands out shared sessions by connection string. Close disposes both and
 * forgets them, so the next access to Connection or Command creates fresh objects. Dispose also
 * drops the factory, after which that access has no factory to build from. DbSessionFactory caches
 * one session per connection string and always builds it with the SqlClient factory.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data;
using System.Data.SqlClient;

namespace Zenrolor.Codd.Session
{
    /// <summary>
    /// 数据库连接，此对象只能维护一次连接，
    /// 统一连接数据库时请不要使用大量的此对象
    /// 应该建立一个这样的对象列表，来减少频繁销毁的资源浪费
    /// 可以进行重用
    /// </summary>
    public class DbSession : IDisposable
    {
        /// <summary>
        /// Null until first access and again after Close.
        /// </summary>
        DbConnection _connection;
        DbCommand _command;

        /// <summary>
        /// 构造方法
        /// </summary>
        /// <param name="factory">提供程序类</param>
        /// <param name="connstr">连接字符串</param>
        public DbSession(DbProviderFactory factory, string connstr)
        {

            ConnectionString = connstr;
            ProviderFactory = factory;
        }

        /// <summary>
        /// 连接字符串
        /// </summary>
        public string ConnectionString { set; get; }
        /// <summary>
        /// 连得使用相关联的数据提供程序类
        /// </summary>
        public DbProviderFactory ProviderFactory { set; get; }

        /// <summary>
        /// 连接
        /// </summary>
        public DbConnection Connection
        {
            get
            {
                if (_connection == null)
                {
                    _connection = ProviderFactory.CreateConnection();
                    _connection.ConnectionString = ConnectionString;

                }
                return _connection;
            }

        }

        /// <summary>
        /// 命令
        /// </summary>
        public DbCommand Command
        {
            get
            {
                if (_command == null)
                {
                    _command = ProviderFactory.CreateCommand();
                    // Reading Connection here creates the connection if needed, so the command and
                    // connection always belong to the same session.
                    _command.Connection = Connection;
                    // A rebuilt command starts as Text, so a type set on an earlier command does
                    // not carry over.
                    _command.CommandType = CommandType.Text;
                }
                return _command;
            }
        }

        /// <summary>
        /// 关闭连接
        /// </summary>
        public void Close()
        {
            try
            {

                Connection.Close();
                Connection.Dispose();
                Command.Dispose();

            }
            catch { }
            finally
            {
                // Nulled even when closing throws, so the same connection is never handed out
                // again.
                _connection = null;
                _command = null;
            }
        }
        /// <summary>
        /// 实现了Dispose
        /// </summary>
        public void Dispose()
        {
            //释放资源吧
            Close();
            //断开该对象与其他对象的连接
            ProviderFactory = null;

        }
    }

    /// <summary>
    /// Static, so every caller in the process shares the cached sessions.
    /// </summary>
    public static class DbSessionFactory
    {

        /// <summary>
        /// 数据库会话工厂集合
        /// </summary>
        static Dictionary<string, DbSession> dbSessionFactoryList = new Dictionary<string, DbSession>();

        public static DbSession GetDbSession(string connectionString)
        {
            //为了解决不必要的资源浪费，此对象中维护了一个字典集合
            //使用时如果没有就创建，有就使用
            DbSession session = null;
            //尝试获取对象
            if (!dbSessionFactoryList.TryGetValue(connectionString, out session))
            {
                //如果不存在就创建一个对象，缺陷就是使用SqlClient底层构建
                DbProviderFactory dbFactory = System.Data.SqlClient.SqlClientFactory.Instance;
                session = new DbSession(dbFactory, connectionString);
                //存储对象，以便后续使用
                dbSessionFactoryList.Add(connectionString, session);
            }
            return session;
        }

    }
}
