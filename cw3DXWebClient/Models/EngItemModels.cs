using System;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace _cw3DXWebClient.Models
{
    /// <summary>
    /// Request to create engineering items, one per entry.
    /// </summary>
    public class PhysicalProductRequestModel
    {
        public List<ItemRequestModel> ItemRequestModels { get; set; }
    }

    public class ItemRequestModel
    {
        public string ObjectType { get; set; }
        public AttributesModel Attributes { get; set; }
    }

    /// <summary>
    /// Attributes of a new engineering item. A PCB component or a 3D package is marked by the
    /// presence of the matching member; an absent member is not sent.
    /// </summary>
    public class AttributesModel
    {
        public string Title { get; set; }
        public string Description { get; set; }
        public EnterpriseReferenceModel EnterpriseReference { get; set; }
        public bool IsManufacturable { get; set; }
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public object PLMPCBPhysicalComponent { get; set; }
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public object PLMPCB3DPackage { get; set; }
    }

    public class EnterpriseReferenceModel
    {
        public string PartNumber { get; set; }
    }

    /// <summary>
    /// Engineering items created or found, with their count.
    /// </summary>
    public class PhysicalProductResponseModel
    {
        public int TotalItems { get; set; }
        public List<PhysicalProductItemModel> PhysicalProducts { get; set; }
    }

    public class PhysicalProductItemModel
    {
        public string ID { get; set; }
        public string Title { get; set; }
        public string Name { get; set; }
        public string Revision { get; set; }
        public string State { get; set; }
        public string Description { get; set; }
        public string Owner { get; set; }
        public DateTime LastModifiedDateTime { get; set; }
        public string CollabSpace { get; set; }
    }

    /// <summary>
    /// Request to place instances of other items under an engineering item.
    /// </summary>
    public class EngItemAttachRequestModel
    {
        public List<InstanceModel> Instances { get; set; }
    }

    public class InstanceModel
    {
        public ReferencedObjectModel ReferencedObject { get; set; }
    }

    public class ReferencedObjectModel
    {
        public string Source { get; set; }
        public string Type { get; set; }
        public string Identifier { get; set; }
        public string RelativePath { get; set; }
    }

    /// <summary>
    /// The items an attach request placed, with their count.
    /// </summary>
    public class ReferencedObjectResponseModel
    {
        public int TotalItems { get; set; }
        public List<RefObjectsItemModel> PhysicalProducts { get; set; }
    }

    public class RefObjectsItemModel
    {
        public string ID { get; set; }
    }
}
