namespace _cw3DXWebClient.Models
{
    /// <summary>
    /// CSRF token handed out by the server: write calls send it back as a header named
    /// <see cref="name"/> with the value <see cref="value"/>.
    /// </summary>
    public class CSRFToken
    {
        public string name { get; set; }
        public string value { get; set; }
    }

    /// <summary>
    /// Answer of the CSRF service.
    /// </summary>
    public class LoginResponseModel
    {
        public CSRFToken csrf { get; set; }
    }
}
