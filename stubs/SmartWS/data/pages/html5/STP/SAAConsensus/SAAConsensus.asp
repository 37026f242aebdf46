<html>
<head><title>SAA Consensus {symbol}</title></head>
<body>
<h1>SAA Consensus: {symbol}</h1>
<p>The analysts' recommendations, target prices (baht) and EPS forecasts (baht), and their consensus.</p>
<table>
{consensus}</table>
</body>
</html>
