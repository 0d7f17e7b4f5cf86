using System;

namespace OpenNETCF.ORM
{
    /// <summary>
    /// How an entity's primary key is given a value. None: the caller sets it.
    /// </summary>
    public enum KeyScheme
    {
        None
    }

    /// <summary>
    /// Marks a class whose instances are stored as rows of a table named after the class.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, Inherited = false)]
    public class EntityAttribute : Attribute
    {
        public EntityAttribute(KeyScheme keyScheme)
        {
            KeyScheme = keyScheme;
        }

        public KeyScheme KeyScheme { get; private set; }
    }
}
