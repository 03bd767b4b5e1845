using System.CodeDom.Compiler;
using System.Runtime.Serialization;
using System.ServiceModel;

namespace CYNONOR.AddressValidation.BingMapsRouteService {
	[GeneratedCode("System.Runtime.Serialization", "4.0.0.0")]
	[DataContract(Namespace="http://dev.virtualearth.net/webservices/v1/common", Name="AuthenticationResultCode")]
	public enum AuthenticationResultCode 
	{
		
			
			[EnumMember()]
			None = 0,
			
			[EnumMember()]
			NoCredentials = 1,
			
			[EnumMember()]
			ValidCredentials = 2,
			
			[EnumMember()]
			InvalidCredentials = 3,
			
			[EnumMember()]
			CredentialsExpired = 4,
			
			[EnumMember()]
			NotAuthorized = 7,

		

	}

	[GeneratedCode("System.Runtime.Serialization", "4.0.0.0")]
	[DataContract(Namespace="http://dev.virtualearth.net/webservices/v1/route", Name="ItineraryWarningType")]
	public enum ItineraryWarningType 
	{
		
			
			[EnumMember()]
			Accident,
			
			[EnumMember()]
			AdminDivisionChange,
			
			[EnumMember()]
			BlockedRoad,
			
			[EnumMember()]
			CheckTimetable,
			
			[EnumMember()]
			Congestion,
			
			[EnumMember()]
			CountryChange,
			
			[EnumMember()]
			DisabledVehicle,
			
			[EnumMember()]
			GateAccess,
			
			[EnumMember()]
			GetOffTransit,
			
			[EnumMember()]
			GetOnTransit,
			
			[EnumMember()]
			IllegalUTurn,
			
			[EnumMember()]
			MassTransit,
			
			[EnumMember()]
			Miscellaneous,
			
			[EnumMember()]
			NoIncident,
			
			[EnumMember()]
			None,
			
			[EnumMember()]
			Other,
			
			[EnumMember()]
			OtherNews,
			
			[EnumMember()]
			OtherTrafficIncidents,
			
			[EnumMember()]
			PlannedEvent,
			
			[EnumMember()]
			PrivateRoad,
			
			[EnumMember()]
			RestrictedTurn,
			
			[EnumMember()]
			RoadClosures,
			
			[EnumMember()]
			RoadHazard,
			
			[EnumMember()]
			ScheduledConstruction,
			
			[EnumMember()]
			SeasonalClosures,
			
			[EnumMember()]
			Tollbooth,
			
			[EnumMember()]
			TollRoad,
			
			[EnumMember()]
			TrafficFlow,
			
			[EnumMember()]
			UnpavedRoad,
			
			[EnumMember()]
			UnscheduledConstruction,
			
			[EnumMember()]
			Weather,
	

	}

	[GeneratedCode("System.Runtime.Serialization", "4.0.0.0")]
	[DataContract(Namespace="http://dev.virtualearth.net/webservices/v1/route", Name="ItineraryWarningSeverity")]
	public enum ItineraryWarningSeverity 
	{
		
			
			[EnumMember()]
			None,
			
			[EnumMember()]
			LowImpact,
			
			[EnumMember()]
			Minor,
			
			[EnumMember()]
			Moderate,
			
			[EnumMember()]
			Serious,

		

	}

	[GeneratedCode("System.Runtime.Serialization", "4.0.0.0")]
	[DataContract(Namespace="http://dev.virtualearth.net/webservices/v1/route", Name="ManeuverType")]
	public enum ManeuverType 
	{
		
			
			[EnumMember()]
			None,
			
			[EnumMember()]
			Unknown,
			
			[EnumMember()]
			DepartStart,
			
			[EnumMember()]
			DepartIntermediateStop,
			
			[EnumMember()]
			DepartIntermediateStopReturning,
			
			[EnumMember()]
			ArriveFinish,
			
			[EnumMember()]
			ArriveIntermediateStop,
			
			[EnumMember()]
			TurnLeft,
			
			[EnumMember()]
			TurnRight,
			
			[EnumMember()]
			TurnBack,
			
			[EnumMember()]
			UTurn,
			
			[EnumMember()]
			TurnToStayLeft,
			
			[EnumMember()]
			TurnToStayRight,
			
			[EnumMember()]
			BearLeft,
			
			[EnumMember()]
			BearRight,
			
			[EnumMember()]
			KeepToStayLeft,
			
			[EnumMember()]
			KeepToStayRight,
			
			[EnumMember()]
			KeepToStayStraight,
			
			[EnumMember()]
			KeepLeft,
			
			[EnumMember()]
			KeepRight,
			
			[EnumMember()]
			KeepStraight,
			
			[EnumMember()]
			Take,
			
			[EnumMember()]
			TakeRampLeft,
			
			[EnumMember()]
			TakeRampRight,
			
			[EnumMember()]
			TakeRampStraight,
			
			[EnumMember()]
			KeepOnrampLeft,
			
			[EnumMember()]
			KeepOnrampRight,
			
			[EnumMember()]
			KeepOnrampStraight,
			
			[EnumMember()]
			Merge,
			
			[EnumMember()]
			Continue,
			
			[EnumMember()]
			RoadNameChange,
			
			[EnumMember()]
			EnterRoundabout,
			
			[EnumMember()]
			ExitRoundabout,
			
			[EnumMember()]
			TurnRightThenTurnRight,
			
			[EnumMember()]
			TurnRightThenTurnLeft,
			
			[EnumMember()]
			TurnRightThenBearRight,
			
			[EnumMember()]
			TurnRightThenBearLeft,
			
			[EnumMember()]
			TurnLeftThenTurnLeft,
			
			[EnumMember()]
			TurnLeftThenTurnRight,
			
			[EnumMember()]
			TurnLeftThenBearLeft,
			
			[EnumMember()]
			TurnLeftThenBearRight,
			
			[EnumMember()]
			BearRightThenTurnRight,
			
			[EnumMember()]
			BearRightThenTurnLeft,
			
			[EnumMember()]
			BearRightThenBearRight,
			
			[EnumMember()]
			BearRightThenBearLeft,
			
			[EnumMember()]
			BearLeftThenTurnLeft,
			
			[EnumMember()]
			BearLeftThenTurnRight,
			
			[EnumMember()]
			BearLeftThenBearRight,
			
			[EnumMember()]
			BearLeftThenBearLeft,
			
			[EnumMember()]
			RampThenHighwayRight,
			
			[EnumMember()]
			RampThenHighwayLeft,
			
			[EnumMember()]
			RampToHighwayStraight,
			
			[EnumMember()]
			EnterThenExitRoundabout,
			
			[EnumMember()]
			BearThenMerge,
			
			[EnumMember()]
			TurnThenMerge,
			
			[EnumMember()]
			BearThenKeep,
			
			[EnumMember()]
			Transfer,
			
			[EnumMember()]
			Wait,
			
			[EnumMember()]
			TakeTransit,
			
			[EnumMember()]
			Walk,
	

	}

}
