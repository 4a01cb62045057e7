// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// The project names this namespace in a using line but calls nothing in it; a namespace shows in
// an assembly only with a type, hence this empty one.
namespace DevComponents.AdvTree
{
    internal class Namespace
    {
    }
}
