namespace TorviTec
{
    /// <summary>
    /// An entry of a combo box: the text it shows and the value behind it.
    /// </summary>
    class MyItem
    {
        public MyItem(string name, string value)
        {
            Name = name;
            Value = value;
        }

        public string Name { get; private set; }
        public string Value { get; private set; }

        public override string ToString()
        {
            return Name;
        }
    }
}
