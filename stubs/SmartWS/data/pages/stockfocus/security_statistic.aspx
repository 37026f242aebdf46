<html>
<head><title>Security Statistic {symbol}</title></head>
<body>
<h1>Security Statistic: {symbol}</h1>
<p>The listing, today's trades, the 52-week range and the daily prices (baht), volumes (shares) and values (baht).</p>
<table>
{security_statistic}</table>
</body>
</html>
