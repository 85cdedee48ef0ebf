using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using Obtaza.CodeBase;
using Obtaza.Data.Core;
using Xunit;

namespace Obtaza.Tests.DataCore
{
    /// <summary>A persistent object and its collection, written the way the project's Persistent* classes are, on a temporary SQLite file.</summary>
    public class PersistentRoundTripTests : IDisposable
    {
        private readonly string _file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".db");
        private readonly OleDbServerConnection _server = new OleDbServerConnection();

        public PersistentRoundTripTests()
        {
            File.WriteAllBytes(_file, new byte[0]);
            _server.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + _file;
            _server.Open();
            new OleDbCommand("CREATE TABLE Note (NoteID INTEGER PRIMARY KEY AUTOINCREMENT, Title TEXT(10), DueDate DATETIME)", _server.ActiveConnection).ExecuteNonQuery();
        }

        public void Dispose()
        {
            _server.ActiveConnection.Dispose();
            File.Delete(_file);
        }

        [Fact]
        public void InsertUpdateLoadAndDelete()
        {
            Notes notes = new Notes(_server);
            Note note = notes.AddNew();
            note.Title = "First";
            note.DueDate = new DateTime(2024, 3, 5);
            note.Update();
            Assert.True(note.NoteID > 0);

            note.Title = "Second";
            Assert.Equal(DataRowState.Modified, note.RowState);
            note.Update();
            Assert.True(notes.Load(note.NoteID));
            Assert.Equal("Second", notes[0].Title);
            Assert.Equal(new DateTime(2024, 3, 5), notes[0].DueDate);

            notes[0].RowState = DataRowState.Deleted;
            notes[0].Update();
            Assert.False(notes.Load(note.NoteID));
        }

        [Fact]
        public void MissingInvalidAndTooLongFieldsFailValidation()
        {
            Note note = new Notes(_server).AddNew();
            AvValidationException ex = Assert.Throws<AvValidationException>(() => note.Update());
            Assert.IsType<AvMissingDataException>(ex.ExceptionList[0]);
            Assert.IsType<AvInvalidDataException>(ex.ExceptionList[1]);

            note.Title = "Far too long";
            note.DueDate = DateTime.Today;
            ex = Assert.Throws<AvValidationException>(() => note.Update());
            Assert.IsType<AvDataOverflowException>(ex.ExceptionList.Single());
        }

        [Fact]
        public void TransactionsNestAndRollbackUndoesTheWhole()
        {
            _server.Commit();
            _server.Rollback();
            _server.BeginTransaction();
            _server.BeginTransaction();
            Note note = new Notes(_server).AddNew();
            note.Title = "Nested";
            note.DueDate = DateTime.Today;
            note.Update();
            _server.Commit();
            Assert.True(_server.IsTransactionActive);

            _server.Rollback();
            Assert.False(_server.IsTransactionActive);
            Assert.False(new Notes(_server).Load(note.NoteID));
        }

        #region Test classes

        public class Note : OleDbBaseDataObject
        {
            private readonly DataField _noteID = new DataField("NoteID", typeof(int), true);
            private readonly DataField _title = new DataField("Title", typeof(string), false);
            private readonly DataField _dueDate = new DataField("DueDate", typeof(DateTime), false);

            public Note()
            {
                _fields.Add(_noteID);
                _fields.Add(_title);
                _fields.Add(_dueDate);
                _noteID.CurrentValue = 0;
                _title.CurrentValue = string.Empty;
                _title.MaxLength = 10;
                _dueDate.CurrentValue = MyDateTime.MinValue;
            }

            public int NoteID { get { return Convert.ToInt32(_noteID.CurrentValue); } }
            public string Title { get { return Convert.ToString(_title.CurrentValue); } set { DataStateChanged(DataRowState.Modified, "Title"); _title.CurrentValue = value; } }
            public DateTime DueDate { get { return Convert.ToDateTime(_dueDate.CurrentValue); } set { DataStateChanged(DataRowState.Modified, "DueDate"); _dueDate.CurrentValue = value; } }

            protected override void Populate(OleDbDataReader reader)
            {
                _noteID.CurrentValue = reader["NoteID"];
                _title.CurrentValue = reader["Title"];
                _dueDate.CurrentValue = reader["DueDate"];
                _dataRowState = DataRowState.Unchanged;
            }

            public override void Update()
            {
                OleDbCommand cmd = new OleDbCommand();
                cmd.Connection = _serverConnection.ActiveConnection;
                cmd.Transaction = _serverConnection.ActiveTransaction;
                if (_dataRowState != DataRowState.Deleted)
                    Validate();
                if (_dataRowState == DataRowState.Added)
                    cmd.CommandText = "INSERT INTO Note (Title, DueDate) VALUES (?, ?)";
                else if (_dataRowState == DataRowState.Modified)
                    cmd.CommandText = "UPDATE Note SET Title = ?, DueDate = ? WHERE NoteID = ?";
                else
                    cmd.CommandText = "DELETE FROM Note WHERE NoteID = ?";
                if (_dataRowState != DataRowState.Deleted)
                {
                    cmd.Parameters.AddWithValue("?", _title.CurrentValue);
                    cmd.Parameters.AddWithValue("?", _dueDate.CurrentValue);
                }
                if (_dataRowState != DataRowState.Added)
                    cmd.Parameters.AddWithValue("?", _noteID.CurrentValue);
                cmd.ExecuteNonQuery();

                if (_dataRowState == DataRowState.Added)
                {
                    cmd.CommandText = "SELECT @@IDENTITY;";
                    cmd.Parameters.Clear();
                    _noteID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
                }
                _dataRowState = DataRowState.Unchanged;
            }

            private void Validate()
            {
                List<AvDataException> exceptions = new List<AvDataException>();
                foreach (DataField field in _fields)
                {
                    if (field.DataType == typeof(string) && field.CurrentValue.ToString().Trim() == string.Empty)
                        exceptions.Add(new AvMissingDataException(field));
                    else if (field.DataType == typeof(DateTime) && MyDateTime.IsMinValue((DateTime)field.CurrentValue))
                        exceptions.Add(new AvInvalidDataException(field));
                    if (field.DataType == typeof(string) && field.MaxLength != -1 && field.CurrentValue.ToString().Length > field.MaxLength)
                        exceptions.Add(new AvDataOverflowException(field));
                }
                if (exceptions.Count > 0)
                    throw new AvValidationException("Update", "Note", exceptions);
            }
        }

        public class Notes : OleDbBaseDataObjectCollection<Note>
        {
            public Notes(OleDbServerConnection serverConnection) : base(serverConnection) { _tableName = "Note"; }

            public bool Load(int noteID)
            {
                OleDbCommand cmd = PrepareTextCommand(string.Format("Select * from {0} where NoteID={1}", _tableName, noteID));
                return ProcessReader(cmd.ExecuteReader());
            }

            protected override object AddNewCore()
            {
                IOleDbPersistentObject item = (IOleDbPersistentObject)base.AddNewCore();
                item.DBServer = _server;
                item.RowState = DataRowState.Added;
                return item;
            }
        }

        #endregion
    }
}
