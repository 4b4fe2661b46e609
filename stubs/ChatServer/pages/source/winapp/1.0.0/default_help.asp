<html>
<head><title>ZenvaTo Help</title></head>
<body>ZenvaTo Help: the tray menu sets your state (Online, Away, Offline), pop-ups and start-up.</body>
</html>
