// Stand-in for the fax web service that TorleNor talks to: a small SOAP 1.1 server over HTTPS
// on localhost that sends, queries, kills and resends faxes held in memory while it runs.
using System.Xml;
using System.Xml.Linq;

// Every operation arrives at one POST route, is read as the first element in the SOAP Body, and is
// checked against the email and password pairs under the Accounts setting. Each email and user
// code pair holds at most one fax, and a new SendFax replaces it. All reads and changes run under
// a lock on that dictionary. A queued fax becomes Sent only when Find reads it, once
// DeliverySeconds (60 by default) have passed.
var builder = WebApplication.CreateBuilder(new WebApplicationOptions { Args = args, ContentRootPath = AppContext.BaseDirectory });
var accounts = builder.Configuration.GetSection("Accounts").Get<Dictionary<string, string>>() ?? new();
var delivery = TimeSpan.FromSeconds(builder.Configuration.GetValue("DeliverySeconds", 60));
var faxes = new Dictionary<(string Email, string UserCode), Fax>();
XNamespace soap = "http://schemas.xmlsoap.org/soap/envelope/";
var app = builder.Build();

IResult Envelope(XElement body, int status) =>
    Results.Content(new XDocument(new XElement(soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", soap),
        new XElement(soap + "Body", body))).ToString(SaveOptions.DisableFormatting), "text/xml; charset=utf-8", null, status);

IResult Fault(string reason) =>
    Envelope(new XElement(soap + "Fault", new XElement("faultcode", "soap:Client"), new XElement("faultstring", reason)), 500);

// Sets the fax on its way to the destination; one with no digit in it can't be dialled.
void Queue(Fax fax, string destination)
{
    fax.Destination = destination;
    fax.QueuedAt = DateTime.UtcNow;
    fax.DeliveredAt = null;
    fax.Status = destination.Any(char.IsDigit) ? "Queued" : "Failed";
    fax.FailureReason = fax.Status == "Failed" ? "Destination " + destination + " is not a fax number" : "";
}

// A queued fax counts as delivered once the delivery delay has passed; judged when it is read.
Fax? Find(string email, string userCode)
{
    if (!faxes.TryGetValue((email, userCode), out var fax)) return null;
    if (fax.Status == "Queued" && DateTime.UtcNow - fax.QueuedAt >= delivery)
    {
        fax.Status = "Sent";
        fax.DeliveredAt = fax.QueuedAt + delivery;
    }
    return fax;
}

app.MapPost("/webtools/sendfax/SendFaxManagerService", async (HttpRequest request) =>
{
    var document = await XDocument.LoadAsync(request.Body, LoadOptions.None, default);
    var operation = document.Root?.Element(soap + "Body")?.Elements().FirstOrDefault();
    if (operation == null) return Fault("The request holds no operation");
    var ns = operation.Name.Namespace;
    string Arg(string name) => (string?)operation.Element(ns + name) ?? "";
    XNamespace types = ns.NamespaceName.EndsWith("/Description") ? ns.NamespaceName[..^"Description".Length] + "Types" : ns.NamespaceName;
    var name = operation.Name.LocalName;
    string email = Arg("emailAddress"), userCode = Arg("userCode");
    if (!accounts.TryGetValue(email, out var password) || password != Arg("password"))
        return Fault("Invalid email address or password");

    // A part with no value is left out of the reply.
    XElement Reply(params (string Name, object? Value)[] parts) =>
        new(types + (name + "Response"), parts.Where(p => p.Value != null).Select(p => new XElement(types + p.Name, p.Value)));

    lock (faxes)
    {
        if (name == "SendFax")
        {
            var documents = operation.Element(ns + "faxDataFiles")?.Elements(ns + "data").Count() ?? 0;
            if (documents == 0) return Fault("At least one document must be sent");
            var fax = new Fax { TransactionId = Guid.NewGuid().ToString("N"), AccountCode = Arg("accountCode"), Documents = documents, Attempt = 1 };
            Queue(fax, Arg("destination"));
            faxes[(email, userCode)] = fax;
            return Envelope(Reply(("TransactionId", fax.TransactionId)), 200);
        }
        if (name is not ("QueryFax" or "KillFax" or "ResendFax")) return Fault("Unknown operation " + name);
        var found = Find(email, userCode);
        if (found == null) return Fault("No fax with user code " + userCode);
        switch (name)
        {
            case "KillFax":
                var killed = found.Status == "Queued";
                if (killed) found.Status = "Killed";
                return Envelope(Reply(("Status", found.Status), ("failureReason", killed ? "" : "A fax that is " + found.Status + " can't be killed")), 200);
            case "ResendFax":
                var resent = found.Status is "Failed" or "Killed" or "Sent";
                if (resent)
                {
                    found.Attempt++;
                    Queue(found, Arg("destination"));
                }
                return Envelope(Reply(("Status", found.Status), ("FailureReason", resent ? found.FailureReason : "The fax is still queued")), 200);
            default:
                var sent = found.DeliveredAt.HasValue;
                return Envelope(Reply(("Destination", found.Destination), ("emailAddress", email), ("userCode", userCode),
                    ("AccountCode", found.AccountCode), ("Status", found.Status), ("FailureReason", found.FailureReason),
                    ("PagesSent", sent ? found.Documents : 0), ("AttemptNumber", found.Attempt), ("CSI", sent ? found.Destination : ""),
                    ("LastDeliveryDate", sent ? XmlConvert.ToString(found.DeliveredAt!.Value, XmlDateTimeSerializationMode.Utc) : null),
                    ("TransactionId", found.TransactionId)), 200);
        }
    }
});

app.Run();

class Fax
{
    public string TransactionId = "", Destination = "", AccountCode = "", Status = "", FailureReason = "";
    public int Documents, Attempt;
    public DateTime QueuedAt;
    public DateTime? DeliveredAt;
}
