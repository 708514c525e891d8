using System.Collections.Generic;
using Newtonsoft.Json;

namespace _cw3DXWebClient.Models
{
    /// <summary>
    /// A task as the server keeps it. In an update only the members that are set are sent, and
    /// only those change.
    /// </summary>
    [JsonObject(ItemNullValueHandling = NullValueHandling.Ignore)]
    public class TaskModel
    {
        public string id { get; set; }
        public string title { get; set; }
        public string description { get; set; }
        public string comments { get; set; }
        public string state { get; set; }
        public string synopsis { get; set; }
        public string owner { get; set; }
        public List<string> assignees { get; set; }
        public List<string> coowners { get; set; }
        public List<string> deliverables { get; set; }
        public List<string> contextobjects { get; set; }
    }

    /// <summary>
    /// A person (or any object) named by id; people also carry their display name.
    /// </summary>
    [JsonObject(ItemNullValueHandling = NullValueHandling.Ignore)]
    public class ObjectRefModel
    {
        public string id { get; set; }
        public string name { get; set; }
    }
}
