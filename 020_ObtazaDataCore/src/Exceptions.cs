using System;
using System.Collections.Generic;

namespace Obtaza.Data.Core
{
	/// <summary>
	/// Base of the application's own exceptions; its Message is shown to the user as it stands.
	/// </summary>
	public class AvException : ApplicationException
	{
		public AvException(string message) : base(message) { }
		public AvException(string message, Exception innerException) : base(message, innerException) { }
	}

	/// <summary>
	/// A rule broken by one field; the message names the field.
	/// </summary>
	public class AvDataException : AvException
	{
		protected AvDataException(string message) : base(message) { }
	}

	/// <summary>A required field has no value.</summary>
	public class AvMissingDataException : AvDataException
	{
		public AvMissingDataException(DataField field)
			: base(string.Format("{0} is required.", field.FieldName)) { }
	}

	/// <summary>A field holds a value it may not have, such as the unset date.</summary>
	public class AvInvalidDataException : AvDataException
	{
		public AvInvalidDataException(DataField field)
			: base(string.Format("{0} does not hold a valid value.", field.FieldName)) { }
	}

	/// <summary>A text field is longer than its column.</summary>
	public class AvDataOverflowException : AvDataException
	{
		public AvDataOverflowException(DataField field)
			: base(string.Format("{0} is longer than {1} characters.", field.FieldName, field.MaxLength)) { }
	}

	/// <summary>
	/// All the broken field rules of one save, thrown before anything is written.
	/// </summary>
	public class AvValidationException : AvException
	{
		private List<AvDataException> _exceptionList;

		public AvValidationException(string operation, string tableName, List<AvDataException> exceptionList)
			: base(string.Format("{0} of {1} failed: {2} field(s) are not valid.", operation, tableName, exceptionList.Count))
		{
			_exceptionList = exceptionList;
		}

		public List<AvDataException> ExceptionList { get { return _exceptionList; } }
	}

	/// <summary>A load that had to find a row found none.</summary>
	public class AvLoadFailedException : AvException
	{
		public AvLoadFailedException(string tableName)
			: base(string.Format("No record was found in {0}.", tableName)) { }
	}

	/// <summary>
	/// A database error (a key or constraint the change breaks) put in words for the user.
	/// </summary>
	public class AvConstraintViolationException : AvException
	{
		public AvConstraintViolationException(Exception innerException)
			: base(string.Format("The changes could not be saved because they break a rule of the database: {0}", innerException.Message), innerException) { }
	}

	/// <summary>A new user was given a name another user already has.</summary>
	public class AvDuplicateUserNameException : AvException
	{
		public AvDuplicateUserNameException(string userName)
			: base(string.Format("The user name '{0}' is already in use.", userName)) { }
	}
}
