/*
 * Holds the bodies sent to the licence server and the call that posts them. A caller fills a
 * LogInfoAPIInData, OverrideRequestData or OverrideResponseData, and Send turns it into JSON with
 * CreateJson, posts it as UTF-8 and returns the reply body as text. OverrideRequestData collects
 * limit rows through SetDetail and one attached file through SetFileText before it is sent.
 * OverrideResponseData names an earlier request by region, regid and requestid, and its Answer and
 * Details take the server's decision.
 */
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using Newtonsoft.Json;

namespace ST.Common
{
    /// <summary>
    /// The data exchanged with the licence server and the call that sends it as JSON.
    /// </summary>
    public class ProductManage
    {
        public LogInfoAPIInData LogInfoInData { get; set; }

        /// <summary>
        /// Default Json.NET settings are used, so each JSON key is the property name exactly as
        /// declared, which is why the data classes use lower-case names.
        /// </summary>
        public string CreateJson(object data)
        {
            return JsonConvert.SerializeObject(data);
        }

        /// <summary>
        /// Posts the data as JSON to serverUrl + apiName and returns the answer text. A refusal
        /// (an HTTP error status) or an unreachable server throws WebException.
        /// </summary>
        internal string Send(string serverUrl, string apiName, object inData, IWebProxy proxy)
        {
            // Trimming avoids a doubled slash: a base ending in "/" with apiName "log" gives
            // base/log rather than base//log.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(serverUrl.TrimEnd('/') + "/" + apiName);
            request.Method = "POST";
            request.ContentType = "application/json; charset=utf-8";
            // The value is in milliseconds (30 seconds), and it covers both GetRequestStream and
            // GetResponse.
            request.Timeout = 30000;
            // A null proxy makes HttpWebRequest connect directly rather than through the system
            // default.
            request.Proxy = proxy;
            byte[] body = Encoding.UTF8.GetBytes(CreateJson(inData));
            // The body must be written and its stream closed before GetResponse sends the request.
            using (Stream stream = request.GetRequestStream())
            {
                stream.Write(body, 0, body.Length);
            }
            // The reply is read as UTF-8 whatever charset the server declares.
            using (WebResponse response = request.GetResponse())
            using (StreamReader reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
            {
                return reader.ReadToEnd();
            }
        }

        /// <summary>
        /// One usage log record; the caller encodes every field before it is serialized.
        /// </summary>
        public class LogInfoAPIInData
        {
            /// <summary>
            /// Empty-string defaults make unset fields serialize as "" instead of null.
            /// </summary>
            public string logtype { get; set; } = "";
            public string appregion { get; set; } = "";
            public string appversion { get; set; } = "";
            public string registrationid { get; set; } = "";
            public string startdt { get; set; } = "";
            public string usetime { get; set; } = "";
        }

        /// <summary>
        /// A request to override design limits; requestid is given by the server on acceptance.
        /// </summary>
        public class OverrideRequestData
        {
            public OverrideRequestData(string region, string regid)
            {
                this.region = region;
                this.regid = regid;
            }

            public string region { get; set; }
            public string regid { get; set; }
            public string key { get; set; } = "";
            public string comment { get; set; } = "";
            public string filename { get; set; } = "";
            public string filetext { get; set; } = "";
            public string requestid { get; set; } = "";
            /// <summary>
            /// The list starts empty and SetDetail only appends to it, so calling it twice with one
            /// id leaves two rows.
            /// </summary>
            public List<DetailClass> details { get; set; } = new List<DetailClass>();

            public void SetDetail(int id, string description, string unit, string lowerLimit, string upperLimit, string currentValue)
            {
                details.Add(new DetailClass
                {
                    detailId = id,
                    description = description,
                    unit = unit,
                    lowerLimit = lowerLimit,
                    upperLimit = upperLimit,
                    currentValue = currentValue
                });
            }

            /// <summary>
            /// Each call replaces the file set by any earlier call.
            /// </summary>
            public void SetFileText(string filename, string text)
            {
                this.filename = filename;
                filetext = text;
            }

            public class DetailClass
            {
                public int detailId { get; set; }
                public string description { get; set; }
                public string unit { get; set; }
                public string lowerLimit { get; set; }
                public string upperLimit { get; set; }
                public string currentValue { get; set; }
            }
        }

        /// <summary>
        /// The question for the answer to an override request, filled in by the server's answer.
        /// </summary>
        public class OverrideResponseData
        {
            public OverrideResponseData(string region, string regid, string requestid)
            {
                this.region = region;
                this.regid = regid;
                this.requestid = requestid;
            }

            public string region { get; set; }
            public string regid { get; set; }
            public string requestid { get; set; }
            /// <summary>
            /// Json.NET reads and writes the enum as its number, 1 or 2; a reply without an answer
            /// leaves 0, which names no member.
            /// </summary>
            public ResponseData.Answers Answer { get; set; }
            public List<DetailClass> Details { get; set; } = new List<DetailClass>();

            public class DetailClass
            {
                public int detailId { get; set; }
                public string overrideLowerLimit { get; set; }
                public string overrideUpperLimit { get; set; }
            }

            public class ResponseData
            {
                public enum Answers
                {
                    Approval = 1,
                    Rejection = 2
                }
            }
        }
    }
}
