using System;

namespace Obtaza.CodeBase.Attributes
{
	/// <summary>Marks a property a data viewer does not show.</summary>
	[AttributeUsage(AttributeTargets.Property)]
	public class HiddenColumnAttribute : Attribute
	{
	}

	/// <summary>Marks the key property of a persistent object (a data viewer hides it too).</summary>
	[AttributeUsage(AttributeTargets.Property)]
	public class PrimaryKeyAttribute : Attribute
	{
	}
}
