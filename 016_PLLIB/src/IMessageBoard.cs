/*
 * Pairs an untyped MessageBoard object with an eMessageBoardTypes value; both can be read and set.
 */
using System;

namespace PLLIB
{
	public interface IMessageBoard
	{
		Object MessageBoard{get;set;}
		
		eMessageBoardTypes MessageBoardType{get;set;}
	}
}
