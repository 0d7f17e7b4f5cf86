using System;

namespace OpenNETCF.ORM
{
    /// <summary>
    /// Marks a property of an entity that is stored as a column named after the property.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, Inherited = true)]
    public class FieldAttribute : Attribute
    {
        public bool IsPrimaryKey { get; set; }
    }
}
