/*
 * Adds a node byte to actions; equality also requires a TclActionZWave.
 */
namespace GaltaLio.Tcl.Domain.Actions.Types
{
    public abstract class TclActionZWave : TclAction
    {
        public byte Node { get; set; }
        
        public override bool Equals(object obj) => obj is TclActionZWave && base.Equals(obj);
    }
}
