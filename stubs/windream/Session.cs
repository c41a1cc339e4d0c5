// Stands in for the windream document-management server's session object, which the profiler
// reaches with CreateObject("windream.Session"). windream can't run here: the object types and
// their indices come from a plain text file (windream.conf beside this assembly, or the file
// named by WINDREAM_STANDIN_CONF), and an import copies the file into a folder under the file's
// Root with its object type and index values written beside it (<file>.idx, "name=value" lines).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

[ComVisible(true), ProgId("windream.Session")]
public class Session
{
    private readonly string root;
    private readonly Dictionary<string, string[]> types = new Dictionary<string, string[]>(StringComparer.OrdinalIgnoreCase);

    public Session()
    {
        string conf = Environment.GetEnvironmentVariable("WINDREAM_STANDIN_CONF");
        if (string.IsNullOrEmpty(conf))
            conf = Path.Combine(Path.GetDirectoryName(typeof(Session).Assembly.Location), "windream.conf");
        root = Path.GetDirectoryName(Path.GetFullPath(conf));
        foreach (string raw in File.ReadAllLines(conf))
        {
            string line = raw.Trim();
            int eq = line.IndexOf('=');
            if (line.StartsWith("#") || eq < 1) continue;
            string key = line.Substring(0, eq).Trim(), value = line.Substring(eq + 1).Trim();
            if (key == "Root") root = Path.Combine(root, value);
            else types[key] = value.Split(';').Select(s => s.Trim()).Where(s => s != "").ToArray();
        }
    }

    public string[] GetObjecttypes() => types.Keys.ToArray();

    public string[] GetIndices(string objecttype)
    {
        if (!types.TryGetValue(objecttype ?? "", out string[] indices))
            throw new ArgumentException("Unknown object type: " + objecttype);
        return indices;
    }

    // Copies file to <Root>/<folder>/<name> and writes the index values beside it; returns the
    // stored file's path. An unknown object type or index name is refused, as the server would.
    public string Import(string file, string objecttype, string folder, string name, string[] indexNames, string[] indexValues)
    {
        string[] known = GetIndices(objecttype);
        var lines = new List<string> { "Objecttype=" + objecttype };
        for (int i = 0; i < indexNames.Length; i++)
        {
            if (!known.Contains(indexNames[i], StringComparer.OrdinalIgnoreCase))
                throw new ArgumentException($"Object type {objecttype} has no index {indexNames[i]}");
            lines.Add(indexNames[i] + "=" + (indexValues[i] ?? "").Replace("\r", " ").Replace("\n", " "));
        }
        string dir = Path.Combine(root, (folder ?? "").Replace('\\', '/').Trim('/'));
        Directory.CreateDirectory(dir);
        string target = Path.Combine(dir, string.IsNullOrEmpty(name) ? Path.GetFileName(file) : name);
        File.Copy(file, target, true);
        File.WriteAllLines(target + ".idx", lines);
        return target;
    }
}
