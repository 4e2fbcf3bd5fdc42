/*
 * Lists five save, prompt or delete actions for a record, valued one through five.
 */
namespace GarroNex
{
	public enum RecordActionType
	{ SaveOnly = 1, SaveAndExit = 2, SaveAndNew = 3, PromptToSave = 4, DeleteAndExit = 5 }
}
