// Stand-in for ErrObject of the VBA type library, which is not to be had here.
// NorvoRa only passes it through its declarations and calls none of its members.
namespace VBA
{
    public interface ErrObject
    {
    }
}
