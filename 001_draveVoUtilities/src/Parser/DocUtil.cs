/*
 * Static helpers that read XML and JSON from files or strings, convert between the two with
 * Json.NET, and write the results back to disk. The file-path and conversion overloads funnel into
 * the single-argument core methods, so their null and empty handling carries over. Each method
 * catches every exception, passes it to Logger.Error and returns a fallback (null, an empty string
 * or nothing written). Callers therefore detect failure by checking the result, not by catching.
 */
using System;
using System.IO;
using System.Xml;

namespace draveVo.Utilities.Parser
{
    public class DocUtil
    {
        /// <summary>
        /// Returns null when either argument is empty. The document is created before the file is
        /// read, so a missing or unreadable file yields an empty non-null XmlDocument rather than
        /// null, and an empty file also yields an empty document.
        /// </summary>
        public static XmlDocument GetXML(string path, string fileName)
        {
            XmlDocument doc = null;
            try
            {
                if (!string.IsNullOrEmpty(path) && !string.IsNullOrEmpty(fileName))
                {
                    doc = new XmlDocument();

                    string content = new StreamReader(Path.Combine(path, fileName)).ReadToEnd();
                    if (!string.IsNullOrEmpty(content))
                    {
                        doc.LoadXml(content);
                    }
                }

            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.GetXML", ex);
            }
            return doc;
        }

        /// <summary>
        /// Returns null only for a null or empty message; because the document exists before
        /// LoadXml runs, malformed XML still returns a non-null document after the error is logged.
        /// </summary>
        public static XmlDocument GetXML(String message)
        {
            XmlDocument doc = null;
            try
            {
                if (!string.IsNullOrEmpty(message))
                {
                    doc = new XmlDocument();
                    doc.LoadXml(message);
                }

            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.GetXML", ex);
            }
            return doc;
        }

        /// <summary>
        /// Returns the file's raw text without checking that it is JSON; the result is an empty
        /// string when either argument is empty or the read fails.
        /// </summary>
        public static string GetJson(string path, string fileName)
        {
            string content = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(path) && !string.IsNullOrEmpty(fileName))
                {
                    using (StreamReader sr = new StreamReader(Path.Combine(path, fileName)))
                    {
                        content = sr.ReadToEnd();
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.GetXML", ex);
            }
            return content;
        }

        /// <summary>
        /// Chains GetXML into the XmlDocument overload, so a null document from empty arguments
        /// comes back as an empty string.
        /// </summary>
        public static string XmlToJson(string path, string fileName)
        {
            string json = string.Empty;
            try
            {
                json = XmlToJson(GetXML(path, fileName));
            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.XmlToJson", ex);
            }
            return json;
        }

        public static string XmlToJson(string sourcePath, string sourceFileName,
            string targetPath, string targetFileName)
        {
            string json = string.Empty;
            try
            {
                json = XmlToJson(GetXML(sourcePath, sourceFileName));
                // The JSON is written whenever a target is given, even if conversion produced an
                // empty string, which leaves an empty target file.
                if (!string.IsNullOrEmpty(targetPath) && !string.IsNullOrEmpty(targetFileName))
                {
                    SaveJson(targetPath, targetFileName, json);
                }
            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.XmlToJson", ex);
            }
            return json;
        }

        /// <summary>
        /// Json.NET maps elements to properties, so &lt;a&gt;1&lt;/a&gt; becomes {"a":"1"}; a null
        /// document gives an empty string.
        /// </summary>
        public static string XmlToJson(XmlDocument xml)
        {
            string json = string.Empty;
            try
            {
                if (xml != null)
                {
                    json = Newtonsoft.Json.JsonConvert.SerializeXmlNode(xml);
                }
            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.XmlToJson", ex);
            }
            return json;
        }

        /// <summary>
        /// Without a root element name, Json.NET needs the JSON to have exactly one top-level
        /// property to act as the XML root; input such as {"a":1,"b":2} throws, is logged, and
        /// returns null.
        /// </summary>
        public static XmlDocument JsonToXml(String json)
        {
            XmlDocument doc = null;
            try
            {
                if (!string.IsNullOrEmpty(json))
                {
                    doc = Newtonsoft.Json.JsonConvert.DeserializeXmlNode(json);
                }
            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.JsonToXml", ex);
            }
            return doc;
        }

        /// <summary>
        /// Same conversion as JsonToXml, but returns the document's InnerXml markup, or null on
        /// empty input or failure.
        /// </summary>
        public static String JsonToXmlString(String json)
        {
            String xml = null;
            try
            {
                if (!string.IsNullOrEmpty(json))
                {
                    xml = Newtonsoft.Json.JsonConvert.DeserializeXmlNode(json).InnerXml;
                }
            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.JsonToXml", ex);
            }
            return xml;
        }

        public static void SaveJson(string path, string fileName, string json)
        {
            try
            {
                if (!string.IsNullOrEmpty(path) && !string.IsNullOrEmpty(fileName))
                {
                    string fullPath = Path.Combine(path, fileName);

                    if (!string.IsNullOrEmpty(fullPath))
                    {
                        SaveJson(fullPath, json);
                    }
                }

            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.SaveJson", ex);
            }
        }

        /// <summary>
        /// File.WriteAllText creates or overwrites the file; a missing directory throws, which is
        /// logged and leaves nothing written.
        /// </summary>
        public static void SaveJson(string fullPath, string json)
        {
            try
            {
                if (!string.IsNullOrEmpty(fullPath))
                {
                    File.WriteAllText(fullPath, json);
                }

            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.SaveJson", ex);
            }
        }

        public static void SaveXML(string path, string fileName, XmlDocument doc)
        {
            try
            {
                if (!string.IsNullOrEmpty(path) && !string.IsNullOrEmpty(fileName))
                {
                    String fullPath = Path.Combine(path, fileName);
                    SaveXML(fullPath, doc);
                }

            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.SaveJson", ex);
            }
        }
        /// <summary>
        /// A null document is skipped without logging; otherwise XmlDocument.Save overwrites any
        /// existing file at fullPath.
        /// </summary>
        public static void SaveXML(string fullPath, XmlDocument doc)
        {
            try
            {
                if (doc != null && !string.IsNullOrEmpty(fullPath))
                {
                    doc.Save(fullPath);
                }
            }
            catch (Exception ex)
            {
                Logger.Error($"DocUtil.SaveJson", ex);
            }
        }
    }
}
