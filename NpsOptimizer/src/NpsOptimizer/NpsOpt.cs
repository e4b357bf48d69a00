/*
 * Parses a data file of set and param statements into native set and table components built
 * through Module1, keeps them by name, and lets callers edit, check and write them back. Reading
 * tokenizes the whole file, then hands each statement to readSet or readParam; sets must be
 * declared before the params that use them. A table's cells live in a map from a key (members
 * joined by spaces, first set first) to the value text. Editing methods change sets and cells
 * directly, and restructure then realigns every table with its sets; write, restructure and
 * isValid all walk the components in declaration order.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace NpsOptimizer
{
    /// <summary>
    /// The input data set: sets and 1-, 2- and 3-D tables read from an AMPL-like data file. The data
    /// lives in native datacomponent objects; the names are kept in file order.
    /// </summary>
    public unsafe class NpsOpt
    {
        /// <summary>
        /// Stored at +12 of each component; a table's code minus SetType is its number of sets,
        /// which valuesOf and setsOf rely on.
        /// </summary>
        internal const int SetType = 1, Table1DType = 2, Table2DType = 3, Table3DType = 4;

        /// <summary>
        /// Filled in file order while reading; later edits do not change these lists.
        /// </summary>
        public List<string> namesOfSets = new List<string>();
        public List<string> namesOfTable1Ds = new List<string>();
        public List<string> namesOfTable2Ds = new List<string>();
        public List<string> namesOfTable3Ds = new List<string>();

        /// <summary>
        /// Name to native component address; fileOrder keeps declaration order for write,
        /// restructure and isValid.
        /// </summary>
        private readonly Dictionary<string, int> components = new Dictionary<string, int>();
        private readonly List<string> fileOrder = new List<string>();

        public NpsOpt(string fileName)
        {
            if (!File.Exists(fileName))
            {
                throw new FileNotFoundException(fileName);
            }
            // The whole file is read at once; parse errors raise InputFileErrorException naming
            // the line.
            read(File.ReadAllLines(fileName));
        }

        public Set getSet(string name)
        {
            // component rejects a name that belongs to another kind, e.g. a table's name passed to
            // getSet.
            return new Set((datacomponent.Set*)component(name, SetType));
        }

        public Table1D getTable1D(string name)
        {
            return new Table1D((datacomponent.Table1D*)component(name, Table1DType));
        }

        public Table2D getTable2D(string name)
        {
            return new Table2D((datacomponent.Table2D*)component(name, Table2DType));
        }

        public Table3D getTable3D(string name)
        {
            return new Table3D((datacomponent.Table3D*)component(name, Table3DType));
        }

        public void changeValue(string table, string member, string value)
        {
            // The 1-D key is the member itself; member and value are stored as given, without the
            // checks reading applies.
            setValue(component(table, Table1DType), member, value);
        }

        public void changeValue(string table, string y, string x, string value)
        {
            // Keys list X first: changeValue(t, "y1", "x1", v) writes key "x1 y1", the order
            // combinations and the file use.
            setValue(component(table, Table2DType), x + " " + y, value);
        }

        public void changeValue(string table, string z, string y, string x, string value)
        {
            // For three sets the key is "x y z", again the reverse of the argument order.
            setValue(component(table, Table3DType), x + " " + y + " " + z, value);
        }

        /// <summary>Adds a member to a set; a member already there changes nothing.</summary>
        public void addMember(string set, string member)
        {
            datacomponent.Set* s = (datacomponent.Set*)component(set, SetType);
            // A member already present leaves the set unchanged.
            if (findMember(s, member) == 0)
            {
                // A 44-byte set node: key string at +12 and flag at 41, the set layout Module1
                // uses.
                int node = Module1.NewNode(44);
                Module1.ConstructString((std.ResourceHandle*)(node + 12));
                Module1.AssignString((std.ResourceHandle*)(node + 12), member);
                Module1.InsertNode(members(s), 41, node);
                s->numberOfMembers++;
                Module1.MarkSetDirty(s);
            }
        }

        public void deleteMember(string set, string member)
        {
            datacomponent.Set* s = (datacomponent.Set*)component(set, SetType);
            int node = findMember(s, member);
            if (node != 0)
            {
                // The set's walking position lives at +60; if it rests on the member being
                // removed, it is moved on first so it is not left on the freed node.
                std.TreeBase.iterator* position = (std.TreeBase.iterator*)((byte*)s + 60);
                if (*(int*)((byte*)position + 4) == node)
                {
                    Module1.AdvanceTreeIterator(position);
                }
                // Table cells keyed by this member stay until restructure.
                Module1.UnlinkNode(members(s), 41, node);
                Module1.DestroyAndFreeNode((std.TreeNode._Node*)node, 1);
                s->numberOfMembers--;
                Module1.MarkSetDirty(s);
            }
        }

        /// <summary>
        /// Brings every table in line with its sets: values of members no longer in a set go, and
        /// new combinations read "^".
        /// </summary>
        public void restructure()
        {
            foreach (string name in fileOrder)
            {
                int table = components[name];
                if (componentType(table) == SetType)
                {
                    continue;
                }
                std.TreeMap* values = valuesOf(table);
                var kept = new Dictionary<string, string>();
                // Each current combination keeps its old text, or "^" if it had none; keys outside
                // the combinations are not collected and go with the erase. With I = {a, b} and
                // cells a → 1, c → 2 after c left I, the table becomes a → 1, b → ^.
                foreach (string key in combinations(table))
                {
                    kept[key] = valueOf(values, key);
                }
                // The texts were copied to managed strings first because the erase frees the
                // native ones.
                Module1.EraseAll(values, 69, value => Module1.DestroyStrings(value, 2));
                foreach (KeyValuePair<string, string> entry in kept)
                {
                    // Refilled through setValue, so "^" cells are now stored explicitly.
                    setValue(table, entry.Key, entry.Value);
                }
            }
        }

        /// <summary>
        /// True when every combination of every table's members holds a number or "*". RMAX_TOT and
        /// POLLUTANT_REDUCTION are left out: the editor does not show them, so it cannot fill them.
        /// </summary>
        public bool isValid
        {
            get
            {
                foreach (string name in fileOrder)
                {
                    int table = components[name];
                    // Sets have no cells; the two named tables are excused as the summary above
                    // explains.
                    if (componentType(table) == SetType || name == "RMAX_TOT" || name == "POLLUTANT_REDUCTION")
                    {
                        continue;
                    }
                    // A table over an empty set has no combinations and counts as valid.
                    foreach (string key in combinations(table))
                    {
                        string value = valueOf(valuesOf(table), key);
                        // isValue also accepts "^", so a missing cell is rejected here explicitly.
                        if (value == "^" || !isValue(value))
                        {
                            return false;
                        }
                    }
                }
                return true;
            }
        }

        /// <summary>Writes the data in the format it was read from.</summary>
        public void write(string fileName)
        {
            var text = new StringBuilder();
            foreach (string name in fileOrder)
            {
                int c = components[name];
                if (componentType(c) == SetType)
                {
                    // Written as "set I := a b ;" with members in the tree's byte order, not the
                    // order they were read.
                    text.Append("set " + name + " :=");
                    foreach (string member in membersOf((datacomponent.Set*)c))
                    {
                        text.Append(" " + member);
                    }
                    text.AppendLine(" ;");
                    continue;
                }
                var sets = new List<string>();
                foreach (int s in setsOf(c))
                {
                    sets.Add(nameOf(s));
                }
                // Written as "param T {I, J} :=" followed by "  key value" per cell; "^" cells are
                // written too and read back, since isValue accepts "^".
                text.Append("param " + name + " {" + string.Join(", ", sets) + "} :=");
                std.TreeMap* values = valuesOf(c);
                int head = *(int*)((byte*)values + 4);
                // Starts at the head's leftmost link and follows Successor until it comes back to
                // the head.
                for (int node = *(int*)head; node != head; node = Module1.Successor(node, 69))
                {
                    text.Append("  " + Module1.ReadString((std.ResourceHandle*)(node + 12)) + " " + Module1.ReadString((std.ResourceHandle*)(node + 40)));
                }
                text.AppendLine(" ;");
            }
            File.WriteAllText(fileName, text.ToString());
        }

        // ---- reading

        private void read(string[] lines)
        {
            var tokens = new List<KeyValuePair<int, string>>();
            for (int i = 0; i < lines.Length; i++)
            {
                string line = lines[i];
                // Everything after '#' on a line is a comment.
                int comment = line.IndexOf('#');
                if (comment >= 0)
                {
                    line = line.Substring(0, comment);
                }
                // Punctuation is padded with spaces so "{I,J}" splits into "{", "I", ",", "J",
                // "}".
                line = line.Replace(";", " ; ").Replace(":=", " := ").Replace("{", " { ").Replace("}", " } ").Replace(",", " , ");
                foreach (string word in line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    // Line numbers are kept 1-based for error messages.
                    tokens.Add(new KeyValuePair<int, string>(i + 1, word));
                }
            }
            int at = 0;
            while (at < tokens.Count)
            {
                int line = tokens[at].Key;
                string word = tokens[at].Value;
                if (word != "set" && word != "param")
                {
                    throw error(line, "unknown word '" + word + "'");
                }
                int end = at + 1;
                // A statement runs to ';', but the next set or param ends the scan, so a forgotten
                // ';' is reported on the statement's own line; a member spelled set or param
                // therefore cannot be read.
                while (end < tokens.Count && tokens[end].Value != ";")
                {
                    if (tokens[end].Value == "set" || tokens[end].Value == "param")
                    {
                        break;
                    }
                    end++;
                }
                if (end >= tokens.Count || tokens[end].Value != ";")
                {
                    throw error(line, "missing ';' after " + word);
                }
                var words = new List<string>();
                // words holds everything between the keyword and ';', both excluded.
                for (int k = at + 1; k < end; k++)
                {
                    words.Add(tokens[k].Value);
                }
                if (word == "set")
                {
                    readSet(line, words);
                }
                else
                {
                    readParam(line, words);
                }
                at = end + 1;
            }
        }

        private void readSet(int line, List<string> words)
        {
            // Expected form: NAME := m1 m2 ...
            if (words.Count < 2 || words[1] != ":=")
            {
                throw error(line, "missing ':=' in set");
            }
            declare(line, words[0]);
            // A 68-byte set component: name at +16, members tree at +48 and walking position at
            // +60.
            datacomponent.Set* s = (datacomponent.Set*)newComponent(68, SetType, words[0]);
            std.AllocatorRef allocator;
            Module1.InitTreeBase(members(s), &allocator, null);
            namesOfSets.Add(words[0]);
            // Registered before members are added because addMember finds the set by name; a
            // member repeated in the file is kept once.
            components[words[0]] = (int)s;
            for (int k = 2; k < words.Count; k++)
            {
                addMember(words[0], words[k]);
            }
            // Leaves the walking position on the first member in byte order.
            reset(s);
        }

        private void readParam(int line, List<string> words)
        {
            // Expected form: NAME { S1 , S2 } := followed by the entries.
            int close = words.IndexOf("}");
            if (words.Count < 4 || words[1] != "{" || close < 0)
            {
                throw error(line, "param without its sets in braces");
            }
            var sets = new List<int>();
            // Set names sit at positions 2, 4, ... with ',' between them, and each must already be
            // declared as a set.
            for (int k = 2; k < close; k += 2)
            {
                int s;
                if (k + 1 < close && words[k + 1] != ",")
                {
                    throw error(line, "sets of a param are separated by ','");
                }
                if (!components.TryGetValue(words[k], out s) || componentType(s) != SetType)
                {
                    throw error(line, "set '" + words[k] + "' not declared");
                }
                sets.Add(s);
            }
            if (sets.Count < 1 || sets.Count > 3 || close + 1 >= words.Count || words[close + 1] != ":=")
            {
                throw error(line, "missing ':=' or wrong number of sets in param");
            }
            declare(line, words[0]);
            // Component sizes for one, two and three sets.
            int[] sizes = { 64, 72, 80 };
            // Type code is Table1DType + count − 1, so two sets give Table2DType.
            int table = newComponent((uint)sizes[sets.Count - 1], Table1DType + sets.Count - 1, words[0]);
            // Set addresses go at +48; +52, +56; or +56, +60, +64, just before the values map.
            for (int k = 0; k < sets.Count; k++)
            {
                *(int*)(table + 44 + 4 * sets.Count + 4 * k) = sets[k];
            }
            std.AllocatorRef allocator;
            Module1.InitTreeMap(valuesOf(table), &allocator, null);
            components[words[0]] = table;
            (sets.Count == 1 ? namesOfTable1Ds : sets.Count == 2 ? namesOfTable2Ds : namesOfTable3Ds).Add(words[0]);

            // Each entry is one member per set and then a value: for {I, J}, "a x 1.5" gives key
            // "a x" and value "1.5".
            int entry = sets.Count + 1;
            // Words left over that do not fill a whole entry stop reading with an error.
            if ((words.Count - close - 2) % entry != 0)
            {
                throw error(line, "entry cut short in " + words[0]);
            }
            for (int k = close + 2; k < words.Count; k += entry)
            {
                for (int m = 0; m < sets.Count; m++)
                {
                    if (findMember((datacomponent.Set*)sets[m], words[k + m]) == 0)
                    {
                        throw error(line, "'" + words[k + m] + "' is not a member of " + nameOf(sets[m]));
                    }
                }
                if (!isValue(words[k + sets.Count]))
                {
                    throw error(line, "'" + words[k + sets.Count] + "' is not a value");
                }
                // A key given twice keeps the later value.
                setValue(table, string.Join(" ", words.GetRange(k, sets.Count)), words[k + sets.Count]);
            }
        }

        private void declare(int line, string name)
        {
            if (components.ContainsKey(name))
            {
                throw error(line, "'" + name + "' declared twice");
            }
            // Only names that pass the duplicate check enter fileOrder; callers add them to
            // components afterwards.
            fileOrder.Add(name);
        }

        private static InputFileErrorException error(int line, string message)
        {
            return new InputFileErrorException("Input data file, line " + line + ": " + message);
        }

        private static bool isValue(string text)
        {
            double number;
            // Numbers parse with the invariant culture, so "1.5" and "2e3" pass while "1,5" does
            // not.
            return text == "^" || text == "*" || double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out number);
        }

        // ---- native data

        private int component(string name, int type)
        {
            int c;
            if (!components.TryGetValue(name, out c) || componentType(c) != type)
            {
                throw new ArgumentException("no such set or table: " + name);
            }
            return c;
        }

        private static int newComponent(uint size, int type, string name)
        {
            // Starts from a zeroed block; the type goes at +12 and the name string at +16.
            int c = Module1.NewNode(size);
            *(int*)(c + 12) = type;
            Module1.ConstructString((std.ResourceHandle*)(c + 16));
            Module1.AssignString((std.ResourceHandle*)(c + 16), name);
            return c;
        }

        private static int componentType(int c)
        {
            return *(int*)(c + 12);
        }

        internal static string nameOf(int c)
        {
            return Module1.ReadString((std.ResourceHandle*)(c + 16));
        }

        internal static std.TreeBase* members(datacomponent.Set* s)
        {
            return (std.TreeBase*)((byte*)s + 48);
        }

        private static std.TreeMap* valuesOf(int table)
        {
            // The values follow the sets: +52, +60 and +68 for one, two and three sets.
            return (std.TreeMap*)(table + 44 + 8 * (componentType(table) - SetType));
        }

        private static int[] setsOf(int table)
        {
            // A 3-D table (type 4) holds three set addresses at +56, +60 and +64.
            int count = componentType(table) - SetType;
            var sets = new int[count];
            for (int k = 0; k < count; k++)
            {
                sets[k] = *(int*)(table + 44 + 4 * count + 4 * k);
            }
            return sets;
        }

        /// <summary>Every key of a table: its members joined by spaces, in the order X, Y, Z.</summary>
        private static List<string> combinations(int table)
        {
            // Starts from one empty key and extends it by each set's members: I = {a, b}, J = {x}
            // give "a x", "b x"; an empty set leaves no keys.
            var keys = new List<string> { "" };
            foreach (int s in setsOf(table))
            {
                var longer = new List<string>();
                foreach (string key in keys)
                {
                    foreach (string member in membersOf((datacomponent.Set*)s))
                    {
                        longer.Add(key.Length == 0 ? member : key + " " + member);
                    }
                }
                keys = longer;
            }
            return keys;
        }

        internal static List<string> membersOf(datacomponent.Set* s)
        {
            var list = new List<string>();
            int head = *(int*)((byte*)members(s) + 4);
            // In-order walk, so members come out sorted by their bytes.
            for (int node = *(int*)head; node != head; node = Module1.Successor(node, 41))
            {
                list.Add(Module1.ReadString((std.ResourceHandle*)(node + 12)));
            }
            return list;
        }

        /// <summary>Puts the set's walking position on its first member.</summary>
        internal static void reset(datacomponent.Set* s)
        {
            // The position is put on the leftmost member, or on the head for an empty set.
            Module1.InitTreeConstIterator((std.TreeBase.const_iterator*)((byte*)s + 60), (std.TreeNode._Node*)*(int*)*(int*)((byte*)members(s) + 4), members(s));
        }

        private static int findMember(datacomponent.Set* s, string member)
        {
            std.ResourceHandle key;
            // A temporary native string holds the search key.
            Module1.ConstructString(&key);
            Module1.AssignString(&key, member);
            std.TreeBase.iterator found;
            Module1.FindTreeIterator(members(s), &found, &key);
            int node = *(int*)((byte*)&found + 4);
            // The found node counts only when it is not the head and its key equals the search key
            // exactly.
            bool match = node != *(int*)((byte*)members(s) + 4) && Module1.CompareStrings((std.ResourceHandle*)(node + 12), &key) == 0;
            // Destroyed before returning so a key over 15 bytes gives back its heap buffer.
            Module1.DestroyString(&key);
            return match ? node : 0;
        }

        /// <summary>The node of a key in a table's values, or 0.</summary>
        private static int findValue(std.TreeMap* values, string text)
        {
            std.ResourceHandle key;
            Module1.ConstructString(&key);
            Module1.AssignString(&key, text);
            std.TreeMap.iterator found;
            Module1.FindTreeMapIterator(values, &found, &key);
            int node = *(int*)((byte*)&found + 4);
            bool match = node != *(int*)((byte*)values + 4) && Module1.CompareStrings((std.ResourceHandle*)(node + 12), &key) == 0;
            Module1.DestroyString(&key);
            return match ? node : 0;
        }

        /// <summary>The cell's text; a combination not held reads "^".</summary>
        internal static string valueOf(std.TreeMap* values, string text)
        {
            int node = findValue(values, text);
            // The value text sits at +40, right after the key string.
            return node == 0 ? "^" : Module1.ReadString((std.ResourceHandle*)(node + 40));
        }

        private static void setValue(int table, string text, string value)
        {
            std.TreeMap* values = valuesOf(table);
            int node = findValue(values, text);
            if (node == 0)
            {
                // A 72-byte map node: key at +12, value at +40, flag at 69.
                node = Module1.NewNode(72);
                Module1.ConstructString((std.ResourceHandle*)(node + 12));
                Module1.AssignString((std.ResourceHandle*)(node + 12), text);
                // The value string is constructed empty before the insert; InsertNode reads only
                // the key.
                Module1.ConstructString((std.ResourceHandle*)(node + 40));
                Module1.InsertNode(values, 69, node);
            }
            Module1.AssignString((std.ResourceHandle*)(node + 40), value);
        }
    }
}
