/*
 * Declares an empty message type with only a parameterless constructor.
 */
namespace ST.Common
{
    public class ControlMessageModel
    {
        public ControlMessageModel()
        {
        }

    }
}
