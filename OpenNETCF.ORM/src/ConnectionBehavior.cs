namespace OpenNETCF.ORM
{
    public enum ConnectionBehavior
    {
        /// <summary>A connection is opened for each operation and closed after it.</summary>
        AlwaysNew,
        /// <summary>One connection is opened on first use and kept open for the store's life.</summary>
        Persistent
    }
}
