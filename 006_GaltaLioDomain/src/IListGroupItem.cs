namespace GaltaLio.Domain
{
    /// <summary>
    /// Header of a group of list rows.
    /// </summary>
    public interface IListGroupItem
    {
        long GroupId { get; }

        string GroupTitle { get; }
    }
}
