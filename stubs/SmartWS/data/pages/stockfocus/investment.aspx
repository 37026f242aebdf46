<html>
<head><title>Investment {symbol}</title></head>
<body>
<h1>Investment: {symbol}</h1>
<p>The investment ratios on the price (the last trade, else the previous close).</p>
<table>
{investment}</table>
</body>
</html>
