/*
 * Names the two ways a transaction can end: commit or rollback.
 */
namespace BrareNex.DataServices.Database
{
    public enum TransactionAction {  Commit = 0, Rollback = 1  }
}
