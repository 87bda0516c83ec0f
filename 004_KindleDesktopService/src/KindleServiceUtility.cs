/*
 * Static helpers that keep no state beyond the check address read from the app settings. Two
 * generic methods convert between JSON strings and DataContract-annotated objects through
 * DataContractJsonSerializer, with UTF-8 bytes on both sides. A connectivity probe tries to open
 * the check address. A bare HTTP request sends no body and reports only the response status.
 */
namespace KindleDesktopService
{
    using System;
    using System.Configuration;
    using System.IO;
    using System.Net;
    using System.Runtime.Serialization.Json;
    using System.Text;

    /// <summary>
    /// JSON (DataContract) reading and writing of the configs and app data, and the web calls.
    /// </summary>
    public static class KindleServiceUtility
    {
        /// <summary>
        /// Read once, when the class is first used. Without an OnlineCheckUrl app setting the
        /// public address is used instead.
        /// </summary>
        private static readonly string ONLINE_CHECK_URL = ConfigurationManager.AppSettings["OnlineCheckUrl"] ?? "http://www.google.com";

        public static T deserializeJsonString<T>(string jsonString)
        {
            DataContractJsonSerializer serializer = new DataContractJsonSerializer(typeof(T));
            using (MemoryStream stream = new MemoryStream(Encoding.UTF8.GetBytes(jsonString)))
            {
                // ReadObject reads the UTF-8 bytes of the string; malformed JSON makes it throw a
                // SerializationException, and a null string already fails in GetBytes.
                return (T)serializer.ReadObject(stream);
            }
        }

        public static string serializeObjectToString<T>(T obj)
        {
            DataContractJsonSerializer serializer = new DataContractJsonSerializer(typeof(T));
            using (MemoryStream stream = new MemoryStream())
            {
                serializer.WriteObject(stream, obj);
                // ToArray copies only the bytes written, unlike GetBuffer, so no spare buffer
                // capacity ends up as trailing zeros in the string.
                return Encoding.UTF8.GetString(stream.ToArray());
            }
        }

        /// <summary>
        /// Any failure to reach the check address counts as offline.
        /// </summary>
        public static bool isOnline()
        {
            try
            {
                using (WebClient client = new WebClient())
                using (Stream stream = client.OpenRead(ONLINE_CHECK_URL))
                {
                    // Success means only that a response stream opened; nothing is read. WebClient
                    // throws on error statuses, so a 404 or 500 from the check address also lands
                    // in the catch and counts as offline.
                    return true;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        public static HttpStatusCode SendRequest(Uri uri, string contentType, string method)
        {
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(uri);
            request.ContentType = contentType;
            request.Method = method;
            // GetResponse throws a WebException for 4xx and 5xx answers, so those reach the caller
            // as exceptions, not as a returned code.
            using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
            {
                return response.StatusCode;
            }
        }
    }
}
