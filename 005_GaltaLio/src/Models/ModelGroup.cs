/*
 * A list group with a numeric id, a title and the ids of groups it can be combined with; equality
 * and hashing use GroupId alone.
 */
namespace GaltaLio.Models
{
    using System.Collections.Generic;
    using GaltaLio.Domain;    

    public class ModelGroup : IListGroupItem
    {        
        /// <summary>
        /// Уникальный идентификатор группы.
        /// </summary>
        public long GroupId { get; set; }

        /// <summary>
        /// Заголовок группы.
        /// </summary>
        public string GroupTitle { get; set; }

        /// <summary>
        /// Список идентификаторов группы, которые можно сложить с текущей
        /// </summary>
        public List<long> UsedGroupIds { get; set; }

        public ModelGroup()
        {
            // This runs before any property is set, so the list starts with the single value 0.
            UsedGroupIds = new List<long> {GroupId};
        }
        
        public ModelGroup(long groupId, string groupTitle, IEnumerable<long> usedGroups)
        {
            GroupId = groupId;
            GroupTitle = groupTitle;
            UsedGroupIds = new List<long>(usedGroups);
        }

        public override bool Equals(object obj)
        {
            var item = obj as ModelGroup;

            // Two groups with the same GroupId are equal whatever their titles or lists. Null and
            // objects of other types never match.
            return item != null ? item.GroupId == GroupId : base.Equals(obj);
        }
        
        public override int GetHashCode()
        {
            return GroupId.GetHashCode();
        }
    }
}
