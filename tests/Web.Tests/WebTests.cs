/*
 * Runs HTTP checks against the running site. They cover the index page's three post forms and its
 * stylesheet, the Excel download returned by posting to the index action, and the redirect from
 * Reset. All tests share one HttpClient with redirects turned off, so Reset's 302 response and its
 * Location header are seen directly rather than followed.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using Xunit;

// Runs against the web application that run.sh hosts at WEB_URL, with the SQL Server stand-in
// loaded with src/Schema.sql and src/SampleData.sql.
public class WebTests
{
    static readonly HttpClient Client = new HttpClient(new HttpClientHandler { AllowAutoRedirect = false })
    {
        // WEB_URL must be set to an absolute URI. The relative paths below resolve against it, so
        // it needs a trailing slash for them to append instead of replacing its last segment.
        BaseAddress = new Uri(Environment.GetEnvironmentVariable("WEB_URL"))
    };

    [Fact]
    public async Task Index_page_offers_the_three_actions_with_the_stylesheet()
    {
        var page = await Client.GetStringAsync("ExportExcel/Index");
        Assert.Equal(new[] { "/", "/ExportExcel/Interop", "/ExportExcel/Reset" },
            Regex.Matches(page, "<form action=\"([^\"]*)\" method=\"post\">").Cast<Match>().Select(m => m.Groups[1].Value));
        // The link's leading slash is dropped so the stylesheet path resolves under the base
        // address too.
        var stylesheet = await Client.GetAsync(Regex.Match(page, "<link href=\"/([^\"]+)\" rel=\"stylesheet\"").Groups[1].Value);
        Assert.Equal("text/css", stylesheet.Content.Headers.ContentType.MediaType);
        Assert.Contains("font-family", await stylesheet.Content.ReadAsStringAsync());
    }

    [Fact]
    public async Task Export_downloads_every_sale_row_as_an_excel_file()
    {
        var response = await Client.PostAsync("ExportExcel/Index", null);
        Assert.Equal("application/vnd.ms-excel", response.Content.Headers.ContentType.MediaType);
        Assert.Equal("UserReport.xls", response.Content.Headers.ContentDisposition.FileName);
        var rows = Regex.Matches(await response.Content.ReadAsStringAsync(), "<tr>(.*?)</tr>").Cast<Match>()
            .Select(row => Regex.Matches(row.Groups[1].Value, "<td>(.*?)</td>").Cast<Match>().Select(cell => cell.Groups[1].Value).ToArray())
            .ToList();
        Assert.Equal(new[] { "SaleId", "Customer", "Product", "Quantity", "Amount", "SaleDate" }, rows[0]);
        // Exactly three data rows are expected after the header, with SaleId 1, 2 and 3 in that
        // order.
        Assert.Equal(new[] { "1", "2", "3" }, rows.Skip(1).Select(row => row[0]));
        Assert.Equal(new[] { "Chen Wei", "Espresso cup", "6" }, rows[3].Skip(1).Take(3));
        // The second sale's customer and product are expected HTML-encoded, which shows that
        // export encodes database text.
        Assert.Equal(new[] { "Bob &lt;Builder&gt;", "Tea &amp; herbs" }, rows[2].Skip(1).Take(2));
    }

    [Fact]
    public async Task Reset_redirects_to_the_index_page()
    {
        var response = await Client.PostAsync("ExportExcel/Reset", null);
        Assert.Equal(HttpStatusCode.Found, response.StatusCode);
        Assert.Equal("/", response.Headers.Location.OriginalString);
    }
}
