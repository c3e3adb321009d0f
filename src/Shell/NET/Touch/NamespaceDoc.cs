/*
 * Holds an empty internal class inside the Shell.NET.Touch namespace.
 */
namespace Shell.NET.Touch {
    internal class NamespaceDoc {
    }
}
