// Stand-in for the Exchange Web Services managed API: folders, folder ids, views and search filters.
using System;
using System.Collections.Generic;
using System.Linq;
using Newtonsoft.Json.Linq;

namespace Microsoft.Exchange.WebServices.Data
{
    public enum WellKnownFolderName
    {
        MsgFolderRoot,
        Inbox,
        SentItems,
        DeletedItems,
        Calendar,
        Contacts,
        Tasks,
        SyncIssues,
    }

    public enum FolderTraversal
    {
        Shallow,
        Deep,
    }

    public enum OffsetBasePoint
    {
        Beginning,
    }

    public sealed class FolderId
    {
        public FolderId(string uniqueId)
        {
            UniqueId = uniqueId;
        }

        public FolderId(WellKnownFolderName folderName)
        {
            FolderName = folderName;
        }

        public string UniqueId { get; }

        internal WellKnownFolderName? FolderName { get; }

        public static implicit operator FolderId(WellKnownFolderName folderName)
        {
            return new FolderId(folderName);
        }

        public override bool Equals(object obj)
        {
            return obj is FolderId other && UniqueId == other.UniqueId && FolderName == other.FolderName;
        }

        public override int GetHashCode()
        {
            return (UniqueId ?? FolderName.ToString()).GetHashCode();
        }

        public override string ToString()
        {
            return UniqueId ?? FolderName.ToString();
        }

        internal JToken ToJson()
        {
            return UniqueId != null ? new JObject { ["Id"] = UniqueId } : new JObject { ["WellKnown"] = FolderName.ToString() };
        }
    }

    public class Folder
    {
        private readonly JObject data;

        internal Folder(ExchangeService service, JObject data)
        {
            Service = service;
            this.data = data;
        }

        public ExchangeService Service { get; }

        public FolderId Id => new FolderId((string)data["Id"]);

        public FolderId ParentFolderId => new FolderId((string)data["ParentFolderId"] ?? string.Empty);

        public string DisplayName => (string)data["DisplayName"];

        public string FolderClass => (string)data["FolderClass"];

        public int TotalCount => (int?)data["TotalCount"] ?? 0;

        public static Folder Bind(ExchangeService service, FolderId id)
        {
            return new Folder(service, (JObject)service.Call("GetFolder", new JObject { ["FolderId"] = id.ToJson() }));
        }
    }

    public sealed class FolderView
    {
        public FolderView(int pageSize, int offset, OffsetBasePoint offsetBasePoint)
        {
            PageSize = pageSize;
            Offset = offset;
        }

        public int PageSize { get; }

        public int Offset { get; set; }

        public PropertySet PropertySet { get; set; }

        public FolderTraversal Traversal { get; set; }
    }

    public sealed class FindFoldersResults
    {
        internal FindFoldersResults(List<Folder> folders, bool moreAvailable)
        {
            Folders = folders;
            MoreAvailable = moreAvailable;
        }

        public List<Folder> Folders { get; }

        public bool MoreAvailable { get; }
    }

    public enum MapiPropertyType
    {
        Boolean,
        Integer,
        String,
        SystemTime,
    }

    public abstract class PropertyDefinitionBase
    {
        internal abstract string Key { get; }
    }

    public sealed class PropertyDefinition : PropertyDefinitionBase
    {
        private readonly string name;

        internal PropertyDefinition(string name)
        {
            this.name = name;
        }

        internal override string Key => name;

        public override string ToString() => name;
    }

    public sealed class ExtendedPropertyDefinition : PropertyDefinitionBase
    {
        public ExtendedPropertyDefinition(Guid propertySetId, string name, MapiPropertyType mapiType)
        {
            PropertySetId = propertySetId;
            Name = name;
            MapiType = mapiType;
        }

        public ExtendedPropertyDefinition(int tag, MapiPropertyType mapiType)
        {
            Tag = tag;
            MapiType = mapiType;
        }

        public Guid? PropertySetId { get; }

        public string Name { get; }

        public int? Tag { get; }

        public MapiPropertyType MapiType { get; }

        internal override string Key => "ext:" + (Tag.HasValue ? "0x" + Tag.Value.ToString("X4") : PropertySetId.Value.ToString("D") + "/" + Name);
    }

    public enum BasePropertySet
    {
        IdOnly,
        FirstClassProperties,
    }

    public sealed class PropertySet : List<PropertyDefinitionBase>
    {
        public PropertySet(BasePropertySet basePropertySet, params PropertyDefinitionBase[] additionalProperties)
        {
            BasePropertySet = basePropertySet;
            AddRange(additionalProperties);
        }

        public BasePropertySet BasePropertySet { get; }
    }

    public static class FolderSchema
    {
        public static readonly PropertyDefinition ParentFolderId = new PropertyDefinition("ParentFolderId");
        public static readonly PropertyDefinition DisplayName = new PropertyDefinition("DisplayName");
        public static readonly PropertyDefinition FolderClass = new PropertyDefinition("FolderClass");
        public static readonly PropertyDefinition TotalCount = new PropertyDefinition("TotalCount");
    }

    public static class ItemSchema
    {
        public static readonly PropertyDefinition LastModifiedTime = new PropertyDefinition("LastModifiedTime");
        public static readonly PropertyDefinition DateTimeReceived = new PropertyDefinition("DateTimeReceived");
    }

    public static class AppointmentSchema
    {
        public static readonly PropertyDefinition Start = new PropertyDefinition("Start");
    }

    public enum LogicalOperator
    {
        And,
        Or,
    }

    /// <summary>A condition the mailbox evaluates on each folder or item.</summary>
    public abstract class SearchFilter
    {
        internal abstract JObject ToJson();

        internal static JToken Value(object value)
        {
            return value is DateTime time ? new JValue(time.ToUniversalTime()) : JToken.FromObject(value);
        }

        public sealed class IsEqualTo : SearchFilter
        {
            private readonly PropertyDefinitionBase property;
            private readonly object value;

            public IsEqualTo(PropertyDefinitionBase propertyDefinition, object value)
            {
                property = propertyDefinition;
                this.value = value;
            }

            internal override JObject ToJson() => new JObject { ["Type"] = "IsEqualTo", ["Property"] = property.Key, ["Value"] = Value(value) };
        }

        public sealed class IsGreaterThanOrEqualTo : SearchFilter
        {
            private readonly PropertyDefinitionBase property;
            private readonly object value;

            public IsGreaterThanOrEqualTo(PropertyDefinitionBase propertyDefinition, object value)
            {
                property = propertyDefinition;
                this.value = value;
            }

            internal override JObject ToJson() => new JObject { ["Type"] = "IsGreaterThanOrEqualTo", ["Property"] = property.Key, ["Value"] = Value(value) };
        }

        public sealed class SearchFilterCollection : SearchFilter
        {
            private readonly LogicalOperator logicalOperator;
            private readonly List<SearchFilter> filters;

            public SearchFilterCollection(LogicalOperator logicalOperator, params SearchFilter[] searchFilters)
            {
                this.logicalOperator = logicalOperator;
                filters = searchFilters.ToList();
            }

            public void Add(SearchFilter searchFilter) => filters.Add(searchFilter);

            internal override JObject ToJson() => new JObject { ["Type"] = logicalOperator.ToString(), ["Filters"] = new JArray(filters.Select(f => f.ToJson())) };
        }
    }
}
