// Stand-in for the Windows API Code Pack's shell properties (see Shell.cs): the two that the
// project reads, taken from the item's path and name.
namespace Microsoft.WindowsAPICodePack.Shell.PropertySystem
{
    public class ShellProperties
    {
        internal ShellProperties(ShellObject item)
        {
            System = new SystemProperties(item);
        }

        public SystemProperties System { get; private set; }
    }

    public class SystemProperties
    {
        private readonly ShellObject item;

        internal SystemProperties(ShellObject item)
        {
            this.item = item;
        }

        public ShellProperty<string> ParsingPath
        {
            get { return new ShellProperty<string>(item.ParsingName); }
        }

        public ShellProperty<string> ItemNameDisplay
        {
            get { return new ShellProperty<string>(item.DisplayName); }
        }
    }

    public class ShellProperty<T>
    {
        internal ShellProperty(T value)
        {
            Value = value;
        }

        public T Value { get; private set; }
    }
}
