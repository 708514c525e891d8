using System.Collections.Generic;

namespace _cw3DXWebClient.Models
{
    /// <summary>
    /// Where and how to post a file to the file server: the file goes to <see cref="ticketURL"/> in
    /// a multipart form whose field <see cref="ticketParamName"/> holds <see cref="ticketParamVal"/>.
    /// </summary>
    public class FCSCheckinTicketData
    {
        public string ticketURL { get; set; }
        public string ticketParamName { get; set; }
        public string ticketParamVal { get; set; }
    }

    public class FCSCheckinTicketModel
    {
        public FCSCheckinTicketData checkinTicketData { get; set; }
    }

    /// <summary>
    /// Answer of the check-in ticket request.
    /// </summary>
    public class FCSCheckinResponseModel
    {
        public List<FCSCheckinTicketModel> FCSTicketCollection { get; set; }
    }

    /// <summary>
    /// The address a document's file is read from, and the file's name.
    /// </summary>
    public class FCSDownloadTicketData
    {
        public string ticketURL { get; set; }
        public string fileName { get; set; }
    }

    public class FCSDownloadTicketModel
    {
        public FCSDownloadTicketData downloadTicketDataelement { get; set; }
    }

    /// <summary>
    /// Answer of the download ticket request.
    /// </summary>
    public class FCSDownloadResponseModel
    {
        public List<FCSDownloadTicketModel> FCSTicketCollection { get; set; }
    }
}
