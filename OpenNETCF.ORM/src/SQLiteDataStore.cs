/*
 * Maps classes marked [Entity] onto tables of a single SQLite file, building each statement's SQL
 * from the [Field] properties found by reflection. DiscoverTypes fills the list of registered
 * types, and CreateStore and EnsureCompatibility build tables from that list. Select, Insert and
 * Update work on any entity type passed to them, registered or not. Every database operation goes
 * through Execute, which picks the connection according to ConnectionBehavior and turns
 * System.Data.SQLite errors into this library's SQLiteException. Each method builds its SQL text
 * and its parameter values from the same Fields array, so the column order and the @p numbering
 * agree.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Reflection;

namespace OpenNETCF.ORM
{
    /// <summary>
    /// A store of [Entity] classes in one SQLite file: a table for each entity, a column for each [Field].
    /// </summary>
    public class SQLiteDataStore : IDisposable
    {
        /// <summary>
        /// This is both the path that StoreExists checks and the Data Source of every connection
        /// that Execute opens.
        /// </summary>
        private readonly string fileName;
        /// <summary>
        /// Holds registered entity types in discovery order; only DiscoverTypes adds to it.
        /// </summary>
        private readonly List<Type> entityTypes = new List<Type>();
        /// <summary>
        /// Execute sets this on first use when ConnectionBehavior is Persistent, and only Dispose
        /// clears it. While it is non-null, Execute uses it whatever ConnectionBehavior says now.
        /// </summary>
        private SQLiteConnection persistentConnection;

        public SQLiteDataStore(string fileName)
        {
            this.fileName = fileName;
        }

        /// <summary>
        /// Defaults to AlwaysNew, the enum's first member. Changing it has effect only before the
        /// persistent connection is opened.
        /// </summary>
        public ConnectionBehavior ConnectionBehavior { get; set; }

        public bool StoreExists
        {
            get { return File.Exists(fileName); }
        }

        /// <summary>
        /// Registers every [Entity] class of the assembly, for CreateStore and EnsureCompatibility.
        /// </summary>
        public void DiscoverTypes(Assembly containingAssembly)
        {
            foreach (Type type in containingAssembly.GetTypes())
            {
                // The attribute must be on the type itself (inherit is false), so a subclass of an
                // entity is not registered unless it is marked too. The Contains check means
                // repeated discovery over the same assembly adds nothing.
                if (type.IsDefined(typeof(EntityAttribute), false) && !entityTypes.Contains(type))
                {
                    entityTypes.Add(type);
                }
            }
        }

        public void CreateStore()
        {
            // All tables are created on one connection. CREATE TABLE has no IF NOT EXISTS, so a
            // table that already exists makes SQLite fail; Execute rethrows that as
            // SQLiteException, and any tables created before it stay created.
            Execute(connection =>
            {
                foreach (Type type in entityTypes)
                {
                    CreateTable(connection, type);
                }
                // The result is unused; Execute only needs a value to return.
                return 0;
            });
        }

        /// <summary>
        /// Gives an existing store the tables and columns that the registered entities have and it lacks.
        /// </summary>
        public void EnsureCompatibility()
        {
            Execute(connection =>
            {
                foreach (Type type in entityTypes)
                {
                    // SQLite column names are case-insensitive, so a property named Name must
                    // match an existing column NAME.
                    var columns = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                    // table_info gives one row per column, and no rows at all for a table that
                    // does not exist.
                    using (var command = new SQLiteCommand("PRAGMA table_info(" + Quote(type.Name) + ")", connection))
                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            columns.Add((string)reader["name"]);
                        }
                    }

                    // No rows means the table is missing, so it is created whole, with its primary
                    // key.
                    if (columns.Count == 0)
                    {
                        CreateTable(connection, type);
                        continue;
                    }
                    // Only missing columns are added; existing columns are never dropped or
                    // retyped, even if the property's type changed.
                    foreach (PropertyInfo field in Fields(type).Where(f => !columns.Contains(f.Name)))
                    {
                        // ADD COLUMN gets only the type from ColumnType and no PRIMARY KEY, so a
                        // key field added this way becomes an ordinary column.
                        NonQuery(connection, "ALTER TABLE " + Quote(type.Name) + " ADD COLUMN " + Quote(field.Name) + " " + ColumnType(field), new object[0]);
                    }
                }
                return 0;
            });
        }

        /// <summary>
        /// Returns the entities whose field equals the value.
        /// </summary>
        public T[] Select<T>(string fieldName, object value) where T : new()
        {
            PropertyInfo[] fields = Fields(typeof(T));
            // Because the name is checked against the properties before any connection is opened,
            // only a real property name is ever put into the WHERE text. The comparison is
            // case-sensitive.
            if (!fields.Any(f => f.Name == fieldName))
            {
                throw new SQLiteException(typeof(T).Name + " has no field " + fieldName);
            }

            return Execute(connection =>
            {
                var items = new List<T>();
                // Columns are selected in the order of fields, so reader column i belongs to
                // fields[i]. For example, fields Id and Name with fieldName Name give "SELECT
                // [Id], [Name] FROM [T] WHERE [Name] = @p0".
                string sql = "SELECT " + string.Join(", ", fields.Select(f => Quote(f.Name))) + " FROM " + Quote(typeof(T).Name)
                    + " WHERE " + Quote(fieldName) + " = @p0";
                using (SQLiteCommand command = Command(connection, sql, new[] { value }))
                using (SQLiteDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var item = new T();
                        for (int i = 0; i < fields.Length; i++)
                        {
                            object stored = reader.GetValue(i);
                            // SQLite hands integers back as Int64, so each value is converted to
                            // the property's type. Convert.ChangeType cannot target Nullable<T>,
                            // so the underlying type is used; for example, a stored 1 read for a
                            // bool? property becomes true.
                            Type type = Nullable.GetUnderlyingType(fields[i].PropertyType) ?? fields[i].PropertyType;
                            // SQL NULL comes back as DBNull and is set on the property as null.
                            fields[i].SetValue(item, stored is DBNull ? null : Convert.ChangeType(stored, type));
                        }
                        items.Add(item);
                    }
                }
                return items.ToArray();
            });
        }

        public void Insert(object item)
        {
            PropertyInfo[] fields = Fields(item.GetType());
            // Builds "INSERT INTO [T] ([A], [B]) VALUES (@p0, @p1)", with one numbered parameter
            // per field in fields order.
            string sql = "INSERT INTO " + Quote(item.GetType().Name) + " (" + string.Join(", ", fields.Select(f => Quote(f.Name)))
                + ") VALUES (" + string.Join(", ", fields.Select((f, i) => "@p" + i)) + ")";
            // Property values are read in the same order as the parameter names, so each value
            // lands in its own column.
            Execute(connection => NonQuery(connection, sql, fields.Select(f => f.GetValue(item)).ToArray()));
        }

        /// <summary>
        /// Writes the entity to the row that has its primary key.
        /// </summary>
        public void Update(object item)
        {
            PropertyInfo[] fields = Fields(item.GetType());
            // Every property in fields carries FieldAttribute, so GetCustomAttribute does not give
            // null here. If several fields are marked as key, the first in fields order is used.
            PropertyInfo key = fields.FirstOrDefault(f => f.GetCustomAttribute<FieldAttribute>().IsPrimaryKey);
            if (key == null)
            {
                throw new SQLiteException(item.GetType().Name + " has no primary key");
            }

            // Every field, the key included, is set, and the key's value is bound a second time as
            // the last parameter. For example, fields Id (key) and Name give "UPDATE [T] SET [Id]
            // = @p0, [Name] = @p1 WHERE [Id] = @p2" with values Id, Name, Id.
            string sql = "UPDATE " + Quote(item.GetType().Name) + " SET " + string.Join(", ", fields.Select((f, i) => Quote(f.Name) + " = @p" + i))
                + " WHERE " + Quote(key.Name) + " = @p" + fields.Length;
            object[] values = fields.Select(f => f.GetValue(item)).Concat(new[] { key.GetValue(item) }).ToArray();
            // If no row has the key, no row changes and no error is raised.
            Execute(connection => NonQuery(connection, sql, values));
        }

        /// <summary>
        /// Closes the persistent connection.
        /// </summary>
        public void Dispose()
        {
            // Once the field is cleared, a later call opens a new connection, and keeps it again
            // if ConnectionBehavior is still Persistent.
            if (persistentConnection != null)
            {
                persistentConnection.Dispose();
                persistentConnection = null;
            }
        }

        private static PropertyInfo[] Fields(Type type)
        {
            // Select, Insert, Update and CreateTable all go through here, so each of them rejects
            // a type that lacks its own [Entity] attribute.
            if (!type.IsDefined(typeof(EntityAttribute), false))
            {
                throw new SQLiteException(type.Name + " is not an entity");
            }
            // Only properties with [Field] are mapped. Each caller uses one returned array for
            // both column names and values, so their order agrees within a call.
            return type.GetProperties().Where(p => p.IsDefined(typeof(FieldAttribute), true)).ToArray();
        }

        private static void CreateTable(SQLiteConnection connection, Type type)
        {
            // Each column is its quoted name, its type from ColumnType, and PRIMARY KEY for key
            // fields. For example, int Id (key) and string Name give "CREATE TABLE [T] ([Id]
            // INTEGER PRIMARY KEY, [Name] TEXT)".
            IEnumerable<string> columns = Fields(type).Select(f => Quote(f.Name) + " " + ColumnType(f)
                + (f.GetCustomAttribute<FieldAttribute>().IsPrimaryKey ? " PRIMARY KEY" : ""));
            NonQuery(connection, "CREATE TABLE " + Quote(type.Name) + " (" + string.Join(", ", columns) + ")", new object[0]);
        }

        private static string ColumnType(PropertyInfo field)
        {
            // Nullable<T> maps like T, so int? also gets INTEGER. A bool is stored as INTEGER, and
            // any other type, such as double or DateTime, as TEXT.
            switch (Type.GetTypeCode(Nullable.GetUnderlyingType(field.PropertyType) ?? field.PropertyType))
            {
                case TypeCode.Boolean:
                case TypeCode.Int16:
                case TypeCode.Int32:
                case TypeCode.Int64:
                    return "INTEGER";
                default:
                    return "TEXT";
            }
        }

        private static string Quote(string name)
        {
            // Square brackets let a name that is a SQL keyword, such as a class named Order, be
            // used as a table or column identifier.
            return "[" + name + "]";
        }

        private static SQLiteCommand Command(SQLiteConnection connection, string sql, object[] values)
        {
            var command = new SQLiteCommand(sql, connection);
            for (int i = 0; i < values.Length; i++)
            {
                // Parameters are named @p0, @p1 and so on by position, to match the SQL the
                // callers build. A null value becomes DBNull.Value, so it is stored as SQL NULL.
                command.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
            }
            return command;
        }

        private static int NonQuery(SQLiteConnection connection, string sql, object[] values)
        {
            using (SQLiteCommand command = Command(connection, sql, values))
            {
                return command.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Runs the work on the persistent connection, or on one opened for it alone, and reports the
        /// database's errors as this library's SQLiteException.
        /// </summary>
        private TResult Execute<TResult>(Func<SQLiteConnection, TResult> work)
        {
            // Once a persistent connection is open it is used for every later call, so setting
            // AlwaysNew afterwards has no effect until Dispose clears it.
            SQLiteConnection connection = persistentConnection;
            try
            {
                if (connection == null)
                {
                    connection = new SQLiteConnection("Data Source=" + fileName);
                    connection.Open();
                    // The connection is kept only under Persistent; under AlwaysNew it is disposed
                    // in finally.
                    if (ConnectionBehavior == ConnectionBehavior.Persistent)
                    {
                        persistentConnection = connection;
                    }
                }
                return work(connection);
            }
            catch (System.Data.SQLite.SQLiteException e)
            {
                // Only the message is carried into the library's exception; exceptions of other
                // types pass through unchanged.
                throw new SQLiteException(e.Message);
            }
            finally
            {
                // The persistent connection stays open for later calls. Any other connection is
                // disposed here, including one whose Open failed.
                if (connection != null && connection != persistentConnection)
                {
                    connection.Dispose();
                }
            }
        }
    }
}
